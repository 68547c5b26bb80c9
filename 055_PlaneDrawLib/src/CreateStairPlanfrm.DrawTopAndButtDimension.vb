' Draws horizontal chain dimensions above and below a plan view. Each method picks the walls,
' doors and windows that lie on the grids and removes them from the caller's lists through ByRef.
' It then collects one boundary per distinct X from those walls, the visible stair runs and the
' doors and windows, adds the first and last Y grids where no boundary sits at their X, and passes
' it all to CreateStairsFrm.DrawFaceTag1. The dimension line is offset 400 mm from the crop box,
' and the two methods differ only in which crop box edge they use.
Imports System.Windows
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports BaseWindows
Imports System.Runtime.InteropServices
Imports System.Linq
Imports System.Collections.Generic
Imports Autodesk.Revit.UI.Selection.ObjectType
Imports System.Windows.Forms
Imports CreateStairs
Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the grids split by direction, the candidate elements, the plan view and the dimension
    ''' type. The three ByRef lists are the caller's walls, doors and windows; on return each is a
    ''' new list without the elements chosen here.
    ''' </summary>
    Private Sub DrawTopDimension(XGrid As List(Of Grid), YGrid As List(Of Grid), WallList As List(Of Element), DoorList As List(Of Element),
                            WinList As List(Of Element), StairsList As List(Of Element), viewpm As ViewPlan, tempView3D As View3D,
                            DimensionTypeGrid As DimensionType, ByRef pWallList As List(Of Element), ByRef pDoorList As List(Of Element),
                            ByRef pWinList As List(Of Element))

        '标注每个墙中心线与和轴网交点到y轴负方向最远墙边线处

        '1.获取轴网上方板中剩余的支撑构建

        '是否是X,Y方向轴网
        Dim IsX = XGrid.Count > 0
        ' Walls are selected only when both flags are set, while doors and windows below check
        ' only IsX.
        Dim IsY = YGrid.Count > 0

        Dim pWall As New List(Of Element)
        ' pWall stays empty unless both grid directions exist, so no wall faces are collected in
        ' that case.
        If IsY AndAlso IsX Then
            ' A wall qualifies when GridClass.Getcurveelementposition gives at least 1 against the
            ' X grids, GridClass.JudgeWallDirection is False, and the Y grid test also gives at
            ' least 1. The filters run in that order, so the Y grid test only sees walls that
            ' passed the first two.
            pWall = WallList.Where(Function(y) GridClass.Getcurveelementposition(XGrid, y) >= 1).Where(Function(x) Not GridClass.JudgeWallDirection(x)).Where(Function(z) GridClass.Getcurveelementposition(YGrid, z) >= 1).ToList
            pWall.AddRange(WallList.Where(Function(y) GridClass.Getcurveelementposition(XGrid, y) >= 1).Where(Function(x) Not GridClass.JudgeWallDirection(x)).Where(Function(z) GridClass.Getcurveelementposition(YGrid, z) >= 1).ToList)
        End If
        '门列表
        Dim dDoorList As New List(Of Element)
        If IsX Then
            ' A door qualifies when Getcurveelementposition against the Y grids is at least 1 and
            ' it is not hidden in viewpm. Hidden doors are dropped before the Except below, so
            ' they stay in the caller's pDoorList.
            dDoorList = DoorList.Where(Function(x) GridClass.Getcurveelementposition(YGrid, x) >= 1).Where(Function(x) x.IsHidden(viewpm) = False).ToList
            ' Windows pass the same two tests and are appended to the same list as the doors.
            dDoorList.AddRange(WinList.Where(Function(x) GridClass.Getcurveelementposition(YGrid, x) >= 1).Where(Function(x) x.IsHidden(viewpm) = False).ToList)
        End If

        ' Except returns new lists and also drops duplicate entries, so the caller's references
        ' change through ByRef.
        pWallList = pWallList.Except(pWall).ToList  '楼面中不包含轴网上方墙
        ' dDoorList holds doors and windows together, so the same list takes doors out of
        ' pDoorList and windows out of pWinList.
        pDoorList = pDoorList.Except(dDoorList).ToList
        pWinList = pWinList.Except(dDoorList).ToList

        '2.标注轴网分割尺寸线及墙体和轴网交点

        '标注墙顶与轴相交的点
        Dim dic As New Dictionary(Of Double, Object) '存储选择构建边界的矩形坐标轴坐标
        ' Keys are X coordinates. Dictionary.Add throws on an existing key, so each Add is guarded
        ' by IsZContains against the keys gathered so far. Walls go in first, so a wall face keeps
        ' its X over a later stair or door edge at the same position.
        For Each wallElement As Element In pWall
            ' GetMaxFaceByBasisX and GetMinFaceByBasisX each pick one face from this list. Each
            ' chosen face is keyed by its Origin.X.
            Dim FaceList = CreateStairsFrm.GetFaceList(doc, wallElement, XYZ.BasisX)
            Dim maxFace = CreateStairsFrm.GetMaxFaceByBasisX(FaceList)
            If maxFace IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, maxFace.Origin.X, 1) Then dic.Add(maxFace.Origin.X, maxFace)
            End If
            ' A null max or min is skipped on its own, so one wall can add zero, one or two
            ' positions.
            Dim face1 = CreateStairsFrm.GetMinFaceByBasisX(FaceList)
            If face1 IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face1.Origin.X, 1) Then dic.Add(face1.Origin.X, face1)
            End If
        Next

        For Each item As Element In StairsList
            ' Only Stairs elements are read; any other element in StairsList adds nothing.
            If TypeOf item Is Stairs Then
                ' Hidden stairs are skipped, so they never add positions.
                If item.IsHidden(viewpm) = True Then Continue For
                ' Each run is measured separately, so a stair with two runs can add up to four
                ' positions, two per run.
                For Each runId As ElementId In CType(item, Stairs).GetStairsRuns()
                    ' Unlike wall faces, run edges are keyed by the X of the edge curve's start
                    ' point (GetEndPoint(0)). An edge that is not parallel to Y is therefore
                    ' measured at that end only.
                    Dim run As Element = doc.GetElement(runId)
                    '获取几何图形
                    Dim facelist1 = CreateStairsFrm.GetAllEdgeList(doc, run)
                    Dim face11 = CreateStairsFrm.GetMaxFaceByBasisX(facelist1)
                    If face11 IsNot Nothing Then
                        If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face11.AsCurve.GetEndPoint(0).X, 1) Then dic.Add(face11.AsCurve.GetEndPoint(0).X, face11)
                    End If
                    Dim face12 = CreateStairsFrm.GetMinFaceByBasisX(facelist1)
                    If face12 IsNot Nothing Then
                        If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face12.AsCurve.GetEndPoint(0).X, 1) Then dic.Add(face12.AsCurve.GetEndPoint(0).X, face12)
                    End If
                Next
            End If
        Next

        '将门窗边线添加
        For Each item As Element In dDoorList
            ' The cast throws if a door or window entry is not a FamilyInstance. An instance with
            ' no host is skipped, because its host's edges are needed below.
            Dim host = CType(item, FamilyInstance).Host
            If host Is Nothing Then
                Continue For
            End If
            ' Edges are read from both the opening and its host. The opening's edges give the
            ' positions to look for, and the host's edges supply the reference when one lies close
            ' enough.
            Dim EdgeList = CreateStairsFrm.GetAllEdgeList(doc, item)
            Dim EdgeList1 = CreateStairsFrm.GetAllEdgeList(doc, host)
            Dim face11 = CreateStairsFrm.GetMaxFaceByBasisX(EdgeList)
            If face11 IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face11.AsCurve.GetEndPoint(0).X, 1) Then
                    ' Prefers the host's edge within 1 mm (1 / 304.8 ft) of the opening edge, so
                    ' the dimension lands on the host. It falls back to the opening's own edge.
                    Dim face3 = CreateStairsFrm.GetEdgeByX(EdgeList1, face11.AsCurve.GetEndPoint(0).X, 1 / 304.8)
                    If face3 IsNot Nothing Then
                        ' The key is the host edge's own X, which can differ from face11's X by up
                        ' to the 1 mm search tolerance.
                        dic.Add(face3.AsCurve.GetEndPoint(0).X, face3)
                    Else
                        dic.Add(face11.AsCurve.GetEndPoint(0).X, face11)
                    End If

                End If
            End If
            ' The min edge takes the same host lookup as the max edge. It is checked against the
            ' current keys, including any just added for this same opening.
            Dim face12 = CreateStairsFrm.GetMinFaceByBasisX(EdgeList)

            If face12 IsNot Nothing Then

                If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face12.AsCurve.GetEndPoint(0).X, 1) Then
                    Dim face4 = CreateStairsFrm.GetEdgeByX(EdgeList1, face12.AsCurve.GetEndPoint(0).X, 1 / 304.8)
                    If face4 IsNot Nothing Then
                        dic.Add(face4.AsCurve.GetEndPoint(0).X, face4)
                    Else
                        dic.Add(face12.AsCurve.GetEndPoint(0).X, face12)
                    End If

                End If
            End If
        Next
        '标注与轴网相交的点
        Dim pRef As New ReferenceArray
        ' Only the first and last grids are referenced, and only when there are at least two. A
        ' grid is left out when a collected edge already sits at its X.
        If YGrid.Count > 1 Then
            ' Each grid's X comes from the start point of its curve. For example, if YGrid.First
            ' starts at X = 0 and a wall face was stored at X = 0, that grid is not appended and
            ' the wall face alone marks that end.
            If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, YGrid.First.Curve.GetEndPoint(0).X, 1) Then
                pRef.Append(New Reference(YGrid.First))
            End If
            If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, YGrid.Last.Curve.GetEndPoint(0).X, 1) Then
                ' First and Last follow the order in which YGrid was passed, which is not sorted
                ' here, so the caller's order decides which grids count as the outer ones. The
                ' dimension line below is unbound along X, 400 mm (400 / 304.8 ft) above the crop
                ' box maximum Y, at the crop box maximum Z.
                pRef.Append(New Reference(YGrid.Last))
            End If
        End If
        '选择视图的y轴正方向的边线
        Dim pLine = Line.CreateUnbound(New XYZ(viewpm.CropBox.Max.X, viewpm.CropBox.Max.Y + 400 / 304.8, viewpm.CropBox.Max.Z), XYZ.BasisX)

        '标注
        Dim Dim2 = CreateStairsFrm.DrawFaceTag1(doc, viewpm, DimensionTypeGrid, dic.Values.ToList, pLine, pRef)


    End Sub

    ''' <summary>
    ''' Same steps as DrawTopDimension, except the line sits 400 mm below the crop box bottom.
    ''' Changes to the collection rules must be made in both.
    ''' </summary>
    Private Sub DrawButtDimension(XGrid As List(Of Grid), YGrid As List(Of Grid), WallList As List(Of Element), DoorList As List(Of Element),
                            WinList As List(Of Element), StairsList As List(Of Element), viewpm As ViewPlan, tempView3D As View3D,
                            DimensionTypeGrid As DimensionType, ByRef pWallList As List(Of Element), ByRef pDoorList As List(Of Element),
                            ByRef pWinList As List(Of Element))

        '标注每个墙中心线与和轴网交点到y轴负方向最远墙边线处

        '1.获取轴网上方板中剩余的支撑构建

        '是否是X,Y方向轴网
        Dim IsX = XGrid.Count > 0
        Dim IsY = YGrid.Count > 0

        Dim pWall As New List(Of Element)
        ' As in the top dimension, pWall stays empty unless both grid directions exist.
        If IsY AndAlso IsX Then
            pWall = WallList.Where(Function(y) GridClass.Getcurveelementposition(XGrid, y) >= 1).Where(Function(x) Not GridClass.JudgeWallDirection(x)).Where(Function(z) GridClass.Getcurveelementposition(YGrid, z) >= 1).ToList
            pWall.AddRange(WallList.Where(Function(y) GridClass.Getcurveelementposition(XGrid, y) >= 1).Where(Function(x) Not GridClass.JudgeWallDirection(x)).Where(Function(z) GridClass.Getcurveelementposition(YGrid, z) >= 1).ToList)
        End If
        '门列表
        Dim dDoorList As New List(Of Element)
        ' Door and window selection depends on IsX and tests against the Y grids, the same as
        ' above.
        If IsX Then
            dDoorList = DoorList.Where(Function(x) GridClass.Getcurveelementposition(YGrid, x) >= 1).Where(Function(x) x.IsHidden(viewpm) = False).ToList
            dDoorList.AddRange(WinList.Where(Function(x) GridClass.Getcurveelementposition(YGrid, x) >= 1).Where(Function(x) x.IsHidden(viewpm) = False).ToList)
        End If

        pWallList = pWallList.Except(pWall).ToList  '楼面中不包含轴网上方墙
        ' dDoorList holds both doors and windows, so this list takes doors out of pDoorList and
        ' windows out of pWinList.
        pDoorList = pDoorList.Except(dDoorList).ToList
        pWinList = pWinList.Except(dDoorList).ToList

        '2.标注轴网分割尺寸线及墙体和轴网交点

        '标注墙顶与轴相交的点
        Dim dic As New Dictionary(Of Double, Object) '存储选择构建边界的矩形坐标轴坐标
        ' The dictionary is new for this method, so no position collected for the top dimension
        ' carries over. Walls are still added first, so they keep an X over later stair or door
        ' edges.
        For Each wallElement As Element In pWall
            Dim FaceList = CreateStairsFrm.GetFaceList(doc, wallElement, XYZ.BasisX)
            Dim maxFace = CreateStairsFrm.GetMaxFaceByBasisX(FaceList)
            If maxFace IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, maxFace.Origin.X, 1) Then dic.Add(maxFace.Origin.X, maxFace)
            End If
            Dim face1 = CreateStairsFrm.GetMinFaceByBasisX(FaceList)
            If face1 IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face1.Origin.X, 1) Then dic.Add(face1.Origin.X, face1)
            End If
        Next

        For Each item As Element In StairsList
            If TypeOf item Is Stairs Then
                ' Hidden stairs are skipped here too, so they never add positions.
                If item.IsHidden(viewpm) = True Then Continue For
                For Each runId As ElementId In CType(item, Stairs).GetStairsRuns()
                    Dim run As Element = doc.GetElement(runId)
                    '获取几何图形
                    Dim facelist1 = CreateStairsFrm.GetAllEdgeList(doc, run)
                    Dim face11 = CreateStairsFrm.GetMaxFaceByBasisX(facelist1)
                    If face11 IsNot Nothing Then
                        If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face11.AsCurve.GetEndPoint(0).X, 1) Then dic.Add(face11.AsCurve.GetEndPoint(0).X, face11)
                    End If
                    Dim face12 = CreateStairsFrm.GetMinFaceByBasisX(facelist1)
                    If face12 IsNot Nothing Then
                        If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face12.AsCurve.GetEndPoint(0).X, 1) Then dic.Add(face12.AsCurve.GetEndPoint(0).X, face12)
                    End If
                Next
            End If
        Next
        '将门窗边线添加
        For Each item As Element In dDoorList
            ' The cast throws for any entry that is not a FamilyInstance, and an opening with no
            ' host adds nothing.
            Dim host = CType(item, FamilyInstance).Host
            If host Is Nothing Then
                Continue For
            End If
            Dim EdgeList = CreateStairsFrm.GetAllEdgeList(doc, item)
            Dim EdgeList1 = CreateStairsFrm.GetAllEdgeList(doc, host)
            Dim face11 = CreateStairsFrm.GetMaxFaceByBasisX(EdgeList)
            If face11 IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face11.AsCurve.GetEndPoint(0).X, 1) Then
                    ' Prefers the host edge within 1 mm of the opening edge and falls back to the
                    ' opening's own edge.
                    Dim face3 = CreateStairsFrm.GetEdgeByX(EdgeList1, face11.AsCurve.GetEndPoint(0).X, 1 / 304.8)
                    If face3 IsNot Nothing Then
                        dic.Add(face3.AsCurve.GetEndPoint(0).X, face3)
                    Else
                        dic.Add(face11.AsCurve.GetEndPoint(0).X, face11)
                    End If

                End If
            End If
            Dim face12 = CreateStairsFrm.GetMinFaceByBasisX(EdgeList)

            If face12 IsNot Nothing Then

                If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, face12.AsCurve.GetEndPoint(0).X, 1) Then
                    Dim face4 = CreateStairsFrm.GetEdgeByX(EdgeList1, face12.AsCurve.GetEndPoint(0).X, 1 / 304.8)
                    If face4 IsNot Nothing Then
                        dic.Add(face4.AsCurve.GetEndPoint(0).X, face4)
                    Else
                        dic.Add(face12.AsCurve.GetEndPoint(0).X, face12)
                    End If

                End If
            End If
        Next
        '标注与轴网相交的点
        Dim pRef As New ReferenceArray
        ' With zero or one Y grid, no grid is referenced and only the collected edges are
        ' dimensioned.
        If YGrid.Count > 1 Then
            If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, YGrid.First.Curve.GetEndPoint(0).X, 1) Then
                pRef.Append(New Reference(YGrid.First))
            End If
            If Not CreateStairsFrm.IsZContains(dic.Keys.ToList, YGrid.Last.Curve.GetEndPoint(0).X, 1) Then
                ' The dimension line below is unbound along X, 400 mm under the crop box minimum
                ' Y, at the crop box minimum Z.
                pRef.Append(New Reference(YGrid.Last))
            End If
        End If
        '选择视图的y轴负方向的边线
        Dim pLine = Line.CreateUnbound(New XYZ(viewpm.CropBox.Min.X, viewpm.CropBox.Min.Y - 400 / 304.8, viewpm.CropBox.Min.Z), XYZ.BasisX)

        '标注
        Dim Dim2 = CreateStairsFrm.DrawFaceTag1(doc, viewpm, DimensionTypeGrid, dic.Values.ToList, pLine, pRef)


    End Sub
End Class
