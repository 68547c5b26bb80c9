' Places one spot elevation on each stair board and each landing in a plan view, and supplies
' geometry helpers for matching faces and merging curve loops. For each element, DrawSpotElevation
' removes older spot elevations whose solid intersects that element. It picks an upward-facing
' edge through GetFaceList, GetOutLoop and GetMaxFaceByBasisZ, then tags the new spot with entity
' values. It reuses one Transaction object for every step: first to resolve the spot type, then
' once per element. The region helpers go from faces to curve loops: faces parallel to a plane are
' compared edge by edge, loops that cross at two or more points are found, and their curves are
' chained into a single CurveLoop.
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Document = Autodesk.Revit.DB.Document
Imports Autodesk.Revit.DB.Visual

Imports RevitFunction
Imports RevitLibIxreVik
Imports System.io
Imports Form = System.Windows.Forms.Form
Imports System.Data.SqlClient
Imports System.Data.DataTable
Imports MoreIxreVik
Imports FuncIxreVik

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each created spot's id is appended to plist, so the caller gets every spot this call
    ''' produced. Boards are read as ElementIds, but Landings are read as elements, which is why the
    ''' two loops reach the id differently.
    ''' </summary>
    Public Shared Sub DrawSpotElevation(ByVal doc As Autodesk.Revit.DB.Document, ByVal ptransfrom As Autodesk.Revit.DB.Transform, ByVal sc As Staircases, Viewpm As View,
                                        ByVal ts As Autodesk.Revit.DB.Transaction, ByVal DimensionTypeGrid As DimensionType, ByRef plist As List(Of ElementId))
        ' If resolving the type fails, the rollback leaves SpotDimType as Nothing; the later
        ' ChangeTypeId call then throws inside each element's Try, and that element's spot is
        ' rolled back.
        Dim SpotDimType As SpotDimensionType = Nothing '绘制需要的高程点尺寸标注类型
        Try
            ts.Start("绘制高程点")
            SpotDimType = MethodPublicClass.GetSpotElevationType(doc, True)
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
        End Try
        '绘制高程点
        For Each bmid In sc.Boards
            ' The search uses the document's active view, not Viewpm, so old spots are found only
            ' in whatever view is active at the time.
            Dim eleList = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_SpotElevations).ToList
            If eleList IsNot Nothing AndAlso eleList.Count > 0 Then
                ' An existing spot is kept for deletion only if it has a solid and that solid's
                ' intersection with the board has at least one face; a spot with no solid, or one
                ' that just touches the board, is not deleted.
                eleList = eleList.Where(
                Function(x)
                    Dim boardid As Autodesk.Revit.DB.Solid = Getsolid(doc, x.Id)
                    If boardid IsNot Nothing Then
                        Dim jiaoji As Autodesk.Revit.DB.Solid = BooleanOperationsUtils.ExecuteBooleanOperation(boardid, Getsolid(doc, bmid), BooleanOperationsType.Intersect)
                        If jiaoji IsNot Nothing AndAlso jiaoji.Faces.Size > 0 Then
                            Return True
                        End If
                    End If
                    Return False
                End Function).ToList
            End If
            ' Only faces aligned with the Z axis are gathered, and their edges from every loop are
            ' flattened into one list before filtering.
            Dim Planeface = CreateStairsFrm.GetFaceList(doc, doc.GetElement(bmid), XYZ.BasisZ)
            Dim EgList As New List(Of Edge)
            For Each pl As PlanarFace In Planeface
                For Each cl As EdgeArray In pl.EdgeLoops
                    For Each eg In cl
                        EgList.Add(eg)
                    Next
                Next
            Next
            '再过滤得到外围边线，不是外围边线不要
            EgList = EgList.Where(Function(x) GetOutLoop(x)).ToList
            ' The single edge chosen here fixes both the reference and the point where the spot is
            ' placed.
            Dim cEdge As Edge = CreateStairsFrm.GetMaxFaceByBasisZ(EgList, True)	'获取参照平面
            Dim spotDim As SpotDimension = Nothing '绘制需要的高程点
            Try
                ts.Start("绘制高程点")
                ' Evaluate(0.5, True) takes the point halfway along the edge by normalized
                ' parameter; that one point serves as origin, bend, end and reference point, and
                ' the False means no leader is drawn.
                spotDim = doc.Create.NewSpotElevation(Viewpm, cEdge.Reference, cEdge.AsCurve.Evaluate(0.5, True),
                                                      cEdge.AsCurve.Evaluate(0.5, True), cEdge.AsCurve.Evaluate(0.5, True),
                                                      cEdge.AsCurve.Evaluate(0.5, True), False) '一个图元只能绘制一个高程点
                If spotDim IsNot Nothing Then
                    spotDim.ChangeTypeId(SpotDimType.Id)
                End If
                RevitDBOClass.AddProperty(spotDim, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                ' Deletion runs inside the same transaction as creation, so a failure anywhere in
                ' this block rolls back both the new spot and the removal of the old ones.
                DeleDimsion(doc, eleList, "")     '删除旧的高程点原理是：尺寸标注里的高程点是置于放置面的交线，遍历尺寸标注，计算出点到另一个构件的距离，小于20mm的尺寸标注就删掉
                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
            End Try
            ' The entity values mark the spot as a board spot and store the board's integer id as
            ' text through Str, which adds a leading space for non-negative numbers.
            If spotDim IsNot Nothing Then
                plist.Add(spotDim.Id)
                RevitDBOClass.SetEntityValue(spotDim, "描述", "", doc)
                RevitDBOClass.SetEntityValue(spotDim, "所属功能", "梯板高程点", doc)
                RevitDBOClass.SetEntityValue(spotDim, "所属id", Str(bmid.IntegerValue), doc)
            End If
        Next
        ' This loop mirrors the board loop step for step; it differs only in passing the landing
        ' element itself to GetFaceList, using bmid.Id for solids and the id tag, and writing a
        ' landing label.
        For Each bmid In sc.Landings '平台！
            Dim eleList = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_SpotElevations).ToList
            If eleList IsNot Nothing AndAlso eleList.Count > 0 Then
                eleList = eleList.Where(
                Function(x)
                    Dim boardid As Autodesk.Revit.DB.Solid = Getsolid(doc, x.Id)
                    If boardid IsNot Nothing Then
                        Dim jiaoji As Autodesk.Revit.DB.Solid = BooleanOperationsUtils.ExecuteBooleanOperation(boardid, Getsolid(doc, bmid.Id), BooleanOperationsType.Intersect)
                        If jiaoji IsNot Nothing AndAlso jiaoji.Faces.Size > 0 Then
                            Return True
                        End If
                    End If
                    Return False
                End Function).ToList
            End If
            Dim Planeface = CreateStairsFrm.GetFaceList(doc, bmid, XYZ.BasisZ)
            Dim EgList As New List(Of Edge)
            For Each pl As PlanarFace In Planeface
                For Each cl As EdgeArray In pl.EdgeLoops
                    For Each eg In cl
                        EgList.Add(eg)
                    Next
                Next
            Next
            '再过滤得到外围边线，不是外围边线不要
            EgList = EgList.Where(Function(x) GetOutLoop(x)).ToList
            Dim cEdge As Edge = CreateStairsFrm.GetMaxFaceByBasisZ(EgList, True)	'获取参照平面
            Dim spotDim As SpotDimension = Nothing '绘制需要的高程点
            Try
                ts.Start("绘制高程点")
                spotDim = doc.Create.NewSpotElevation(Viewpm, cEdge.Reference, cEdge.AsCurve.Evaluate(0.5, True),
                                                      cEdge.AsCurve.Evaluate(0.5, True), cEdge.AsCurve.Evaluate(0.5, True),
                                                      cEdge.AsCurve.Evaluate(0.5, True), False) '一个图元只能绘制一个高程点
                If spotDim IsNot Nothing Then
                    spotDim.ChangeTypeId(SpotDimType.Id)
                End If
                RevitDBOClass.AddProperty(spotDim, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                DeleDimsion(doc, eleList, "")     '删除旧的高程点原理是：尺寸标注里的高程点是置于放置面的交线，遍历尺寸标注，计算出点到另一个构件的距离，小于20mm的尺寸标注就删掉
                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
            End Try
            If spotDim IsNot Nothing Then
                plist.Add(spotDim.Id)
                RevitDBOClass.SetEntityValue(spotDim, "描述", "", doc)
                RevitDBOClass.SetEntityValue(spotDim, "所属功能", "楼梯平台高程点", doc)
                RevitDBOClass.SetEntityValue(spotDim, "所属id", Str(bmid.Id.IntegerValue), doc)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns Nothing when the element has no geometry or no solid with faces. Computed references
    ''' and non-visible objects are included so that the returned faces keep references usable for
    ''' dimensions.
    ''' </summary>
    Public Shared Function Getsolid(ByVal doc As Document, ByVal EleId As ElementId) As Autodesk.Revit.DB.Solid
        '获取几何体
        Getsolid = Nothing
        Dim CLineElement As Element = doc.GetElement(EleId)         '获取子构件
        Dim GeoOtions As Options         '获取几何体
        GeoOtions = doc.Application.Create.NewGeometryOptions       '获取几何体
        GeoOtions.ComputeReferences = True      '计算构件的引用
        GeoOtions.IncludeNonVisibleObjects = True       '包括不可见的对象
        Dim Planeface As New List(Of PlanarFace)        '获取面
        Dim TopFace As New List(Of PlanarFace)      '获取顶面
        Dim GeometryElement As GeometryElement = CLineElement.get_Geometry(GeoOtions)       '获取几何体
        If Not GeometryElement Is Nothing AndAlso GeometryElement.Count > 0 Then        '获取几何体
            Dim flag As Boolean = False          '关闭开关
            For Each geoOb In GeometryElement  '扣下几何体
                If TypeOf geoOb Is Autodesk.Revit.DB.Solid Then
                    Dim ts As Autodesk.Revit.DB.Solid = TryCast(geoOb, Autodesk.Revit.DB.Solid)
                    ' Each solid with faces overwrites the result, so when there are several, the
                    ' last one in iteration order is returned, not the largest.
                    If ts.Faces.Size > 0 Then
                        Getsolid = ts
                        flag = True       '关闭开关
                    End If
                End If
            Next
            ' Instance geometry is searched only when no top-level solid had faces.
            If flag = False Then          '关闭开关
                For Each geoOb In GeometryElement  '扣下几何体
                    If TypeOf geoOb Is Autodesk.Revit.DB.GeometryInstance Then
                        Dim geoIns As GeometryInstance = TryCast(geoOb, GeometryInstance)
                        Dim tGeoElement As GeometryElement = geoIns.Symbol.get_Geometry(GeoOtions)
                        If Not tGeoElement Is Nothing Then
                            ' The symbol geometry is in the family's own coordinates, and the
                            ' instance transform moves it into model space so that intersections
                            ' with other elements line up.
                            tGeoElement = tGeoElement.GetTransformed(geoIns.Transform)      '获取几何体
                            For Each ggeoOb In tGeoElement  '扣下几何体
                                If TypeOf ggeoOb Is Autodesk.Revit.DB.Solid Then
                                    Dim ts As Autodesk.Revit.DB.Solid = TryCast(ggeoOb, Autodesk.Revit.DB.Solid)
                                    If ts.Faces.Size > 0 Then
                                        Getsolid = ts
                                        flag = True       '关闭开关
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
    End Function
#Region "将板、与梯段、平台三个图元相交后圈定的放置面组成一个指定边界的放置面，支撑生成相应的面"
    '将板挤压出来的体与平台、梯段相交的面
    Private Sub CommonFace(ByVal cutSolid As Autodesk.Revit.DB.Solid, ByVal tempPlane As Autodesk.Revit.DB.Plane, ByVal cutSolidIn As Autodesk.Revit.DB.Solid,
                           ByVal tempPlaneIn As Autodesk.Revit.DB.Plane, ByRef tempFaceList As List(Of PlanarFace))
        '梯板、板的相交的面
        Dim rightFaceList As List(Of PlanarFace) = GetRightFace(cutSolid, tempPlane.Normal)
        ' Both solids are reduced to their planar faces parallel or anti-parallel to their own
        ' plane's normal; a face from the first set is kept when some face in the second set has a
        ' boundary with the same edges.
        Dim rightFacel As List(Of PlanarFace) = GetRightFace(cutSolidIn, tempPlaneIn.Normal)
        For Each rFace As PlanarFace In rightFaceList
            Dim IsFind As Boolean = False
            For Each rFaceL As PlanarFace In rightFacel
                Dim EqualCurveCount As Integer = 0
                ' Only the first curve loop of each face is compared, so holes and further loops
                ' take no part in the match.
                Dim loop1 = rFace.GetEdgesAsCurveLoops.FirstOrDefault       '获得面的边（曲线）循环
                Dim loop2 As CurveLoop = rFaceL.GetEdgesAsCurveLoops.FirstOrDefault     '获得面的边（曲线）循环
                If Not loop1.Count = loop2.Count Then '如果第一个边界数和第二个不同数量则跳过
                    Continue For
                Else
                    For Each c1 As Curve In loop1
                        ' A curve counts as shared when both of its endpoints meet one curve of
                        ' the other loop in either direction, within 0.0003 on each axis (in
                        ' Revit's internal feet).
                        If loop2.Any(Function(c2) (IsSamePoint(c1.GetEndPoint(0), c2.GetEndPoint(0)) AndAlso IsSamePoint(c1.GetEndPoint(1), c2.GetEndPoint(1))) OrElse (IsSamePoint(c1.GetEndPoint(0), c2.GetEndPoint(1)) AndAlso IsSamePoint(c1.GetEndPoint(1), c2.GetEndPoint(0)))) Then
                            EqualCurveCount += 1
                        End If
                    Next
                End If
                ' The match needs every curve of loop1 to find a partner; because several curves
                ' may match the same partner, this counts matches, not a one-to-one pairing.
                If loop1.Count = EqualCurveCount Then
                    IsFind = True
                    Exit For
                End If
            Next
            If IsFind Then
                tempFaceList.Add(rFace) '获取到的面存起来，有几名就有几个面作为被影响的参照面
            Else
                Continue For
            End If
        Next
    End Sub
    '获取用户指定方向最大的面
    Public Function GetRightFace(ByVal cutSolid As Solid, ByVal basis As XYZ) As List(Of PlanarFace)
        '获取用户指定方向最大的面
        Dim allFace As New List(Of PlanarFace)
        ' Returns every planar face whose normal points along basis or opposite to it, with no
        ' area test; curved faces are skipped.
        Dim facesI As FaceArrayIterator = cutSolid.Faces.ForwardIterator
        While facesI.MoveNext
            Dim tempFace As PlanarFace = TryCast(facesI.Current, PlanarFace)
            If tempFace Is Nothing Then Continue While
            If tempFace.FaceNormal.IsAlmostEqualTo(basis) OrElse tempFace.FaceNormal.IsAlmostEqualTo(basis.Negate) Then
                allFace.Add(tempFace)
            End If
        End While
        Return allFace
    End Function
    '寻找重合边并获取
    Private Function FindOverLappingCurve(ByVal curve1 As Autodesk.Revit.DB.CurveLoop, ByVal curve2 As Autodesk.Revit.DB.CurveLoop, Optional ByVal Precision As Double = 0.0003) As List(Of XYZ)
        '寻找重合点
        FindOverLappingCurve = New List(Of XYZ)
        ' Returns an empty list when either loop is Nothing or has no curves.
        If curve2 Is Nothing OrElse curve2.Count = 0 OrElse curve1 Is Nothing OrElse curve1.Count = 0 Then
            Exit Function
        End If
        For Each c1 As Curve In curve1
            For Each c2 As Curve In curve2
                Dim tempResultArray As IntersectionResultArray = Nothing
                ' Every curve of one loop is tested against every curve of the other, so the cost
                ' grows with the product of the two curve counts.
                Dim tempSetResult = c2.Intersect(c1, tempResultArray)
                If Not tempResultArray Is Nothing Then
                    If tempResultArray.Size > 0 Then
                        Dim ResultArraySize As Integer = tempResultArray.Size
                        For Each IR As IntersectionResult In tempResultArray
                            ' Points already collected within Precision on every axis are not
                            ' added again, so a corner shared by two adjacent curves appears once.
                            If Not HasSamePoint(FindOverLappingCurve, IR.XYZPoint, Precision) Then			' 不包含
                                FindOverLappingCurve.Add(IR.XYZPoint)           '添加点
                            End If
                        Next
                    End If
                End If
            Next
        Next
    End Function
    Private Function HasSamePoint(ByVal PtList As List(Of XYZ), ByVal XYZpoint As XYZ, Optional ByVal Precision As Double = 0.0003) As Boolean
        '是否已经含有相同的点
        For Each p As XYZ In PtList
            ' Each axis is compared on its own with a strict less-than: for example, a difference
            ' of 0.0002 in X alone counts as the same point, but a difference of exactly 0.0003
            ' does not.
            If Math.Abs(p.X - XYZpoint.X) < Precision AndAlso Math.Abs(p.Y - XYZpoint.Y) < Precision AndAlso Math.Abs(p.Z - XYZpoint.Z) < Precision Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' When a match is found, LastList is pointed at the same List object as PtList, so removing
    ''' the point also changes the caller's PtList; the loop returns at once, so the enumeration is
    ''' not continued after the removal.
    ''' </summary>
    Private Function HasSamePoint(ByVal PtList As List(Of XYZ), ByVal XYZpoint As XYZ, ByRef LastList As List(Of XYZ), Optional ByVal Precision As Double = 0.0003) As Boolean
        '是否已经含有相同的点
        For Each p As XYZ In PtList
            If Math.Abs(p.X - XYZpoint.X) < Precision AndAlso Math.Abs(p.Y - XYZpoint.Y) < Precision AndAlso Math.Abs(p.Z - XYZpoint.Z) < Precision Then
                LastList = PtList
                LastList.Remove(p)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' This is the same per-axis tolerance test as HasSamePoint, applied to one pair of points; it
    ''' is Shared so the form's static code can use it.
    ''' </summary>
    Public Shared Function IsSamePoint(ByVal pt As XYZ, ByVal XYZpoint As XYZ, Optional ByVal Precision As Double = 0.0003) As Boolean
        '是否已经含有相同的点
        If Math.Abs(pt.X - XYZpoint.X) < Precision AndAlso Math.Abs(pt.Y - XYZpoint.Y) < Precision AndAlso Math.Abs(pt.Z - XYZpoint.Z) < Precision Then
            Return True
        End If

        Return False
    End Function
    '对列表中的curveLoop进行样条合并
    Private Sub SpliceCurveLoopPar(ByRef tempCurveLoopList As List(Of CurveLoop))
        ' Repeatedly merges any two loops in the list that cross at two or more points, until a
        ' full pass finds nothing to merge. Each merge removes one entry, so the loop ends.
        Dim index As Integer = 0
        While index < tempCurveLoopList.Count
            Dim tempCL1 As CurveLoop = tempCurveLoopList(index)
            ' TypeOf is False for a Nothing entry, so empty slots are stepped over and not merged.
            If TypeOf tempCL1 Is CurveLoop Then
            Else
                index += 1
                Continue While
            End If
            Dim IsSplice As Boolean = False
            Dim forIndex As Integer = index + 1
            While forIndex < tempCurveLoopList.Count
                Dim tempCL2 As CurveLoop = tempCurveLoopList(forIndex)
                If TypeOf tempCL2 Is CurveLoop Then
                Else
                    forIndex += 1
                    Continue While
                End If
                Dim Pointlist As New List(Of XYZ)
                Pointlist = FindOverLappingCurve(tempCL1, tempCL2)
                ' A single shared point, such as two loops touching at one corner, is not enough
                ' to trigger a merge.
                If Pointlist.Count > 1 Then ' 重合点大于0
                    Try
                        tempCL1 = SpliceCurveLoop(tempCL1, tempCL2, Pointlist) '将多个边组合为curveLoop循环
                        ' A failed splice, whether it returns Nothing or throws, restores the
                        ' original loop and moves on to the next candidate, so the list is left
                        ' unchanged for that pair.
                        If tempCL1 Is Nothing Then
                            tempCL1 = tempCurveLoopList(index)
                            forIndex += 1
                            Continue While
                        End If
                    Catch ex As Exception
                        tempCL1 = tempCurveLoopList(index)
                        forIndex += 1
                        Continue While
                    End Try
                    ' The merged loop takes the earlier slot and the partner is removed, so later
                    ' indexes shift down by one.
                    tempCurveLoopList(index) = tempCL1
                    tempCurveLoopList.RemoveAt(forIndex)
                    IsSplice = True
                    Exit While
                Else
                    forIndex += 1
                End If
            End While
            ' After a merge the scan restarts from the first loop, because the new, larger loop
            ' may now overlap entries that were checked earlier.
            If IsSplice Then
                index = 0
            Else
                index += 1
            End If
        End While
    End Sub
    '点FindOverLappingCurve合并为CurveLoop
    Private Function SpliceCurveLoop(ByVal curve1 As Autodesk.Revit.DB.CurveLoop, ByVal curve2 As Autodesk.Revit.DB.CurveLoop, ByVal PtList As List(Of XYZ), Optional ByVal Precision As Double = 0.0003) As Autodesk.Revit.DB.CurveLoop
        '获取含有重复点列表的边
        Dim tempCList As New List(Of Curve)
        '两个循环内含重叠点
        '循环加入不同的边，含有交点的边都不加入
        '有重复点的CurveLoop的数量不能为2
        AppendCurve(curve1, PtList, tempCList, Precision)
        ' Both loops feed one curve pool through AppendCurve using the same overlap points; when
        ' nothing comes back, there is nothing to splice and the caller keeps the original loops.
        AppendCurve(curve2, PtList, tempCList, Precision)
        If tempCList.Count = 0 Then
            Return Nothing
        End If
        '组合新列表
        Dim newCList As New List(Of Curve)
        Dim index As Integer = 0
        '从i=0的点开始遍历，如果下一个点含有和开始的不相同，则添加

        Dim tempCurve As Curve = tempCList(0)
        newCList.Add(tempCurve)
        Dim startPoint As XYZ = tempCurve.GetEndPoint(0)
        Dim endPoint As XYZ = tempCurve.GetEndPoint(1)
        tempCList.Remove(tempCurve)
        ' Each pass looks for a curve touching the current chain end: for example, from
        ' a(0,0→1,0), b(1,1→1,0) is reversed to reach (1,1), then c(1,1→0,1) is added as it is.
        While index < tempCList.Count
            Dim c As Curve = tempCList(index)
            If IsSamePoint(endPoint, c.GetEndPoint(0)) Then
                endPoint = c.GetEndPoint(1)
                newCList.Add(c)
                tempCList.Remove(c)
                ' The search restarts at the front after each addition, because a curve skipped
                ' earlier may now fit the new chain end.
                index = 0
            ElseIf IsSamePoint(endPoint, c.GetEndPoint(1)) Then
                endPoint = c.GetEndPoint(0)
                ' A curve that meets the chain at its far end is reversed, so it runs from its
                ' end back to its start and keeps its exact shape.
                Dim newCline = c.CreateReversed()
                newCList.Add(newCline)
                tempCList.Remove(c)
                index = 0
            Else
                index += 1
            End If
        End While
        ' Any curve that could not be linked means the pool is not one continuous chain, so no
        ' loop is returned.
        If tempCList.Count > 0 Then
            Return Nothing
        End If
        ' CurveLoop.Create throws if the curves are not contiguous; SpliceCurveLoopPar catches
        ' that and treats the pair as not spliceable.
        Dim tempCurveloop = CurveLoop.Create(newCList)
        Return tempCurveloop
    End Function
#End Region

End Class
