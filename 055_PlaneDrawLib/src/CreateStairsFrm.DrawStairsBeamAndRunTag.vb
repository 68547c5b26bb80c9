' Draws dimensions in a plan view for stairs beams and, in the method marked as set aside, for
' stairs runs. For each element it gathers geometry such as edges, faces and a nearby grid, then
' builds a ReferenceArray and an unbound dimension line. Inside the caller's transaction it
' creates the dimension, deletes the dimensions collected earlier for that element, and commits.
' When a new dimension has no bounding box in the active view, DrawDetailline draws 1 mm detail
' lines on the geometry and dimensions those instead, returning their ids as a string. The new
' dimension id is then appended to plist and tagged through SetEntityValue with its function,
' description and owning element id.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

Imports System
Imports System.Data
Imports System.Collections.Generic
Imports System.Linq
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows
Imports System.Math

Imports RevitLibIxreVik.RevitVersionClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.GetRevitElementClass
Imports Autodesk.Revit.DB.Plumbing

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' 绘制楼梯梁尺寸标注
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Viewpm"></param>
    ''' <param name="listGrids"></param>
    ''' <param name="DimensionTypeGrid"></param>
    ''' <param name="ts"></param>
    Public Shared Sub DrawStairsBeamTag(doc As Document, ptransform As Transform, listGrids As List(Of Grid), Viewpm As View, ts As Transaction, DimensionTypeGrid As DimensionType, StairsBeamTagMoveLen As Double, ByRef plist As List(Of ElementId))

        ' Beams are found by class name within the view. An empty result ends the method before
        ' any transaction is opened.
        Dim lvList As List(Of Element) = GetElementByClassName(doc, "楼梯梁", Viewpm)
        If lvList.Count = 0 Then
            MsgBox("未找到楼梯梁!", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' Keeps only model beams whose location is a non-cyclic curve. The cast assumes every
        ' remaining Location is a LocationCurve.
        lvList = lvList.Where(Function(x) x.Location IsNot Nothing).Where(Function(x) Not CType(x.Location, LocationCurve).Curve.IsCyclic).Where(Function(x As Element) x.ViewSpecific = False).ToList()
        If lvList.Count = 0 Then
            MsgBox("未找到垂直于视图的楼梯梁!", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' Holds ids of dimensions made by earlier iterations, so the cleanup list for the next
        ' beam leaves out what this loop just drew.
        Dim createdDimIds As New List(Of ElementId)
        For Each lv As Element In lvList

            '删除之前绘制的这个楼梯梁的尺寸标注(不论尺寸标注是手动标注还是程序绘制的 ,只要在楼梯梁上绘制的尺寸标注都删除)
            Dim dm As List(Of Element) = (New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).ToElements()).ToList()

            ' The list is collected before the new dimension exists, so DeleDimsion later removes
            ' dimensions that were present when this beam was reached, manual ones included.
            If dm IsNot Nothing AndAlso dm.Count > 0 Then
                dm = dm.Where(Function(x) x.Category.Id.IntegerValue = -2000260 AndAlso Not createdDimIds.Contains(x.Id)).ToList()
            End If


            '获取楼梯梁上面的面的面对象集合,尽量多的加载楼梯梁上面的面 
            Dim myEdgeList = GetAllEdgeList(doc, lv)

            ' Keys are X coordinates of edge midpoints in ptransform's local frame, and values are
            ' the edges to dimension.
            Dim dicpara As New Dictionary(Of Double, Object)
            Dim EdgeOrPlane As Object = Nothing
            Dim nGrid As Grid = Nothing

            ' The outermost edges along ptransform's X axis give the two sides of the beam. The
            ' midpoint is mapped into local coordinates so its X can be compared with the other
            ' side and with the grid.
            Dim FaceMax As Edge = GetFaceByTransformMaxX(myEdgeList, ptransform)
            Dim maxpoint As XYZ = New XYZ
            If FaceMax IsNot Nothing Then
                maxpoint = ptransform.Inverse.OfPoint(FaceMax.AsCurve.Evaluate(0.5, True))
                ' If IsZContains, called with 1, finds this X already among the keys, the edge is
                ' not added. Min and max edges that coincide therefore yield one reference.
                If Not IsZContains(dicpara.Keys.ToList, maxpoint.X, 1) Then
                    dicpara.Add(maxpoint.X, FaceMax)
                End If
            End If


            Dim FaceMin As Edge = GetFaceByTransformMinX(myEdgeList, ptransform)
            Dim minpoint = New XYZ
            If FaceMin IsNot Nothing Then
                minpoint = ptransform.Inverse.OfPoint(FaceMin.AsCurve.Evaluate(0.5, True))

                If Not IsZContains(dicpara.Keys.ToList, minpoint.X, 1) Then
                    dicpara.Add(minpoint.X, FaceMin)
                End If
            End If

            '轴线
            If listGrids.Count > 0 Then

                ' nGrid stays Nothing unless GetClosestGrid assigns it from the two side
                ' positions. With no grids there is no grid reference.
                GetClosestGrid(listGrids, maxpoint.X, minpoint.X, nGrid, ptransform)

            End If


            ' The dimension line runs along ptransform.BasisX through the centre of the beam's box
            ' in the active view. Its Z is StairsBeamTagMoveLen below the lowest edge of the beam.
            EdgeOrPlane = Line.CreateUnbound(New XYZ((lv.BoundingBox(doc.ActiveView).Min.X + lv.BoundingBox(doc.ActiveView).Max.X) / 2, (lv.BoundingBox(doc.ActiveView).Min.Y + lv.BoundingBox(doc.ActiveView).Max.Y) / 2, GetMinZByEdge(GetAllEdgeList(doc, lv)) - StairsBeamTagMoveLen), ptransform.BasisX)
            Dim reArr As New ReferenceArray
            If nGrid IsNot Nothing Then

                ' The grid is skipped when the local X of its start point matches an edge already
                ' being dimensioned, which would put two references at one position.
                If Not IsZContains(dicpara.Keys.ToList, ptransform.Inverse.OfPoint(nGrid.Curve.GetEndPoint(0)).X, 1) Then
                    reArr.Append(New Reference(nGrid))
                End If
            End If
            Dim newDim As Dimension = Nothing
            Dim snoitstr As String = ""
            Try
                ' ts is started and committed once per beam, so it must not already be open when
                ' this method is called.
                ts.Start("绘制楼梯梁尺寸标注")
                newDim = DrawFaceTag1(doc, Viewpm, DimensionTypeGrid, dicpara.Values.ToList, EdgeOrPlane, reArr)

                If newDim Is Nothing OrElse newDim.BoundingBox(doc.ActiveView) Is Nothing Then
                    If newDim IsNot Nothing Then doc.Delete(newDim.Id)
                    newDim = DrawDetailline(doc, Viewpm, DimensionTypeGrid, dicpara.Values.ToList, EdgeOrPlane, reArr, Viewpm.UpDirection / 304.8, snoitstr)
                End If
                ' Sets the first parameter named "引线" to 0. This and the following lines assume
                ' newDim is not Nothing; an exception here rolls back the whole beam transaction.
                newDim.GetParameters("引线")(0).[Set](0)

                AddProperty(newDim, GetEntity("尺寸标记", doc, Nothing, ""))

                ' Old dimensions are deleted inside the same transaction, so they remain in place
                ' when drawing fails and RollBack runs.
                DeleDimsion(doc, dm, "")

                ts.Commit()
                createdDimIds.Add(newDim.Id)
            Catch ex As Exception
                ts.RollBack()
                MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
            End Try
            ' Recording and tagging happen after the transaction block, and any exception here is
            ' swallowed.
            Try
                If newDim IsNot Nothing Then
                    plist.Add(newDim.Id)
                    ' snoitstr holds the underscore-joined ids of fallback detail lines, or stays
                    ' empty when DrawFaceTag1 succeeded.
                    SetEntityValue(newDim, "描述", snoitstr, doc)
                    SetEntityValue(newDim, "所属功能", "梯梁定位尺寸标注", doc)
                    SetEntityValue(newDim, "所属id", Str(lv.Id.IntegerValue), doc)
                End If
            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' Dimensions geometry indirectly. Each PlanarFace or Edge in lvList gets a short detail line
    ''' in the active view, starting on the geometry and running along dir. The dimension then
    ''' references those lines plus every non-null reference in rerArr, and objects of other types
    ''' are ignored. LineList is appended to and never reset, so an empty start with ids 101 and 205
    ''' gives "101_205".
    ''' </summary>
    Public Shared Function DrawDetailline(doc As Document, Viewpm As View, DimensionTypeGrid As DimensionType, lvList As List(Of Object), tempLine As Line, rerArr As ReferenceArray, dir As XYZ, ByRef LineList As String) As Dimension
        Dim rrde As ReferenceArray
        rrde = New ReferenceArray

        For ti As Integer = 0 To lvList.Count - 1
            If TypeOf lvList(ti) Is PlanarFace Then
                Dim pface As PlanarFace = lvList(ti)
                ' For a face, the start point is the face evaluated at the minimum corner of its
                ' UV bounding box.
                Dim temEdgeLine As Line = Line.CreateBound(pface.Evaluate(pface.GetBoundingBox.Min), pface.Evaluate(pface.GetBoundingBox.Min) + dir)
                ' The category looked up by the name "线" is made visible in the active view each
                ' time a line is drawn.
                SetCategoryHidden(doc.ActiveView, doc.Settings.Categories("线"), False)
                Dim detail As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, temEdgeLine)
                If LineList = "" Then
                    LineList = detail.Id.IntegerValue.ToString()
                Else
                    LineList = LineList + "_" + detail.Id.IntegerValue.ToString()
                End If

                rrde.Append(detail.GeometryCurve.Reference)

            ElseIf TypeOf lvList(ti) Is Edge Then

                Dim eg As Edge = lvList(ti)
                ' For an edge, the line starts at the edge's parameter midpoint.
                Dim temEdgeLine As Line = Line.CreateBound(eg.Evaluate(0.5), eg.Evaluate(0.5) + dir)
                SetCategoryHidden(doc.ActiveView, doc.Settings.Categories("线"), False)

                Dim detail As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, temEdgeLine)
                If LineList = "" Then
                    LineList = detail.Id.IntegerValue.ToString()
                Else
                    LineList = LineList + "_" + detail.Id.IntegerValue.ToString()
                End If
                rrde.Append(detail.GeometryCurve.Reference)

            End If
        Next
        For Each er As Reference In rerArr
            If er IsNot Nothing Then
                rrde.Append(er)
            End If
        Next

        ' The detail lines live in doc.ActiveView, while the dimension is created in Viewpm.
        Return doc.Create.NewDimension(Viewpm, tempLine, rrde, DimensionTypeGrid)

    End Function

    ''' <summary>
    ''' 绘制梯段厚度尺寸标注 ### 暂时弃用
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Viewpm"></param>
    ''' <param name="DimensionTypeGrid"></param>
    ''' <param name="sc"></param>
    ''' <param name="ts"></param>
    Public Shared Sub DrawRunTag(doc As Document, sc As List(Of StairsRun), Viewpm As View, DimensionTypeGrid As DimensionType, ts As Transaction, ByRef plist As List(Of ElementId), ByRef Idstr As String)

        ' Measures a run's thickness as the distance between its largest face and the nearest
        ' parallel edge of a horizontal face. Runs whose largest face is not edge-on to the view
        ' are skipped and listed in Idstr.
        For Each lv As StairsRun In sc

            '删除之前绘制的这个楼梯段的尺寸标注(不论尺寸标注是手动标注还是程序绘制的 ,只要在楼梯段上绘制的尺寸标注都删除)
            Dim dm As List(Of Element) = (New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions).ToElements()).ToList()

            If dm IsNot Nothing AndAlso dm.Count > 0 Then
                ' This list also contains dimensions created for earlier runs in this loop, and
                ' all of it is passed to DeleDimsion later.
                dm = dm.Where(Function(x) x.Category.Id.IntegerValue = -2000260).ToList()
            End If


            '放置尺寸标注的参照面
            Dim listObj As New List(Of Object)

            '获取楼梯段上面的面的边缘曲线
            Dim myEdgeList As List(Of Edge) = GetAllEdgeList(doc, lv)
            Dim myFaceList As List(Of PlanarFace) = GetAllFaceList(doc, lv)

            If myFaceList.Count > 0 Then


                '获取面积最大的面 代表踏步平面投影方向(方向近似垂直于视图)
                Dim PlaneMax As PlanarFace = myFaceList.OrderByDescending(Function(x) x.Area).First()
                '踏步面与视图of正切 不满足要求的过滤掉
                If Abs(PlaneMax.FaceNormal.DotProduct(Viewpm.ViewDirection)) > 0.017 Then ''绕x轴旋转1角度的正弦值=0.017
                    ' Rejected run ids are joined with "、". Starting from empty, rejecting runs 12
                    ' and 34 gives "、12、34".
                    Idstr = Idstr & "、" & CType(lv.Id.IntegerValue, String)
                    Continue For
                End If
                '根据踏步面获取边界线
                Dim boundLineMinDis As Double = Double.MaxValue '最小距离
                Dim boundLine As Edge = Nothing '最小距离对应的边界线
                '根据z值 过滤非竖直面
                Dim fteMaxFaceList = GetMaxFaceByBasisZ(myFaceList)

                ' A face counts as horizontal when its normal at UV (0.5, 0.5) is within 1 degree
                ' of +Z or -Z. The edges of these faces are the candidates for the thickness line.
                Dim flatFaceList As List(Of PlanarFace) = myFaceList.Where(Function(x) x.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) <= 1 / 180 * Math.PI OrElse Abs(x.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI) <= 1 / 180 * Math.PI).ToList()


                Dim myEdgeLists As New List(Of Edge)
                For Each pface As PlanarFace In flatFaceList

                    For Each cl As EdgeArray In pface.EdgeLoops

                        For Each edg As Edge In cl
                            myEdgeLists.Add(edg)

                        Next
                    Next
                Next


                For Each edg As Edge In myEdgeLists
                    If (edg.AsCurve().IsCyclic = True) Then
                        Continue For
                    End If

                    ' Keeps only edges nearly parallel to PlaneMax (|direction·normal| < 0.017).
                    ' The cast assumes every non-cyclic edge is a Line.
                    If Abs((CType(edg.AsCurve(), Line)).Direction.DotProduct(PlaneMax.FaceNormal)) < 0.017 Then
                        '计算边界线中点到平面的距离
                        Dim tmpInterSec As IntersectionResult = PlaneMax.Project(edg.AsCurve().Evaluate(0.5, True))

                        ' When the midpoint does not project onto PlaneMax, each end point is
                        ' tried in turn, and the edge is dropped if none projects. The distance is
                        ' still measured from the midpoint.
                        If tmpInterSec Is Nothing Then
                            tmpInterSec = PlaneMax.Project(edg.AsCurve().GetEndPoint(0))


                            If tmpInterSec Is Nothing Then
                                tmpInterSec = PlaneMax.Project(edg.AsCurve().GetEndPoint(1))
                                If tmpInterSec Is Nothing Then
                                    Continue For
                                End If
                            End If

                        End If
                        Dim dis As Double = tmpInterSec.XYZPoint.DistanceTo(edg.AsCurve().Evaluate(0.5, True))

                        '小于公差 不考虑
                        If dis < 1 / 304.8 Then
                            Continue For
                        End If


                        If dis < boundLineMinDis Then
                            Dim tmpEdge As Edge = edg
                            If tmpEdge IsNot Nothing Then
                                boundLineMinDis = dis
                                boundLine = tmpEdge
                            End If
                        End If
                    End If
                Next
                ' boundLine stays Nothing when no edge qualifies. In that case only the face
                ' yields a reference below.
                listObj.Add(PlaneMax)
                listObj.Add(boundLine)
                '获取尺寸标注


                Dim tempLine As Line = Line.CreateUnbound(New XYZ((lv.BoundingBox(Viewpm).Min.X + lv.BoundingBox(Viewpm).Max.X) / 2, (lv.BoundingBox(Viewpm).Min.Y + lv.BoundingBox(Viewpm).Max.Y) / 2, lv.BoundingBox(Viewpm).Min.Z + (lv.BoundingBox(Viewpm).Max.Z - lv.BoundingBox(Viewpm).Min.Z) / 5), PlaneMax.FaceNormal)

                ' tempLine passes through the run's plan box centre and runs along PlaneMax's
                ' normal, at one fifth of the box height. For example, Min.Z 0 and Max.Z 10 give Z
                ' = 2.
                Dim reArr As New ReferenceArray()
                '创建尺寸标注
                For kk As Integer = 0 To listObj.Count - 1

                    If TypeOf listObj(kk) Is PlanarFace Then
                        Dim tmpRef As Reference = (CType(listObj(kk), PlanarFace)).Reference
                        If tmpRef IsNot Nothing Then
                            reArr.Append(tmpRef)
                        End If


                    ElseIf TypeOf listObj(kk) Is Edge Then
                        ' The edge is referenced through its first end point rather than as a
                        ' whole edge.
                        Dim tmpRef As Reference = (CType(listObj(kk), Edge)).GetEndPointReference(0)
                        If tmpRef IsNot Nothing Then
                            reArr.Append(tmpRef)
                        End If

                    End If
                Next


                ' With no references, no transaction is opened for this run.
                If reArr.Size = 0 Then
                    Continue For
                End If

                Dim newDim As Dimension = Nothing
                Dim snoitstr As String = ""
                Try
                    ts.Start("绘制尺寸标注")
                    newDim = doc.Create.NewDimension(Viewpm, tempLine, reArr, DimensionTypeGrid)
                    ' Uses the same visibility test as the beam method, with two fallbacks. First
                    ' the references are rebuilt by MethodPublicClass.ToRightDimension. Next,
                    ' DrawDetailline draws 1 mm lines perpendicular to both the dimension line and
                    ' the view direction, and receives an empty array so only those lines are
                    ' referenced.
                    If newDim.BoundingBox(doc.ActiveView) Is Nothing Then
                        Dim tmprerr As Object = MethodPublicClass.ToRightDimension(doc, lv.Id, reArr)
                        doc.Delete(newDim.Id)

                        newDim = doc.Create.NewDimension(Viewpm, tempLine, tmprerr, DimensionTypeGrid)
                        If newDim.BoundingBox(doc.ActiveView) Is Nothing Then
                            doc.Delete(newDim.Id)
                            newDim = DrawDetailline(doc, Viewpm, DimensionTypeGrid, listObj, tempLine, New ReferenceArray, tempLine.Direction.CrossProduct(Viewpm.ViewDirection).Normalize / 304.8, snoitstr)

                        End If


                    End If

                    newDim.GetParameters("引线")(0).[Set](0)
                    AddProperty(newDim, GetEntity("尺寸标记", doc, Nothing, ""))

                    DeleDimsion(doc, dm, "")
                    doc.Regenerate()


                    ts.Commit()
                Catch ex As Exception

                    ts.RollBack()
                    MsgBox(ex.Message & ex.StackTrace)
                End Try
                Try
                    ' Only a dimension that still has a bounding box in the active view is
                    ' recorded, and tagging errors are swallowed.
                    If newDim IsNot Nothing AndAlso newDim.BoundingBox(doc.ActiveView) IsNot Nothing Then
                        plist.Add(newDim.Id)
                        SetEntityValue(newDim, "描述", snoitstr, doc)
                        SetEntityValue(newDim, "所属功能", "梯段厚度尺寸标注", doc)
                        SetEntityValue(newDim, "所属id", Str(lv.Id.IntegerValue), doc)
                    End If
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub

End Class
