' Draws two vertical chains of dimensions for a stair plan view, one left of the crop box and one
' right of it, and each chain measures the Y positions of walls, stair runs, doors, windows and
' the outer Y grids. Both methods run the same pipeline. They pick walls that start inside the
' grid box and doors or windows whose host starts inside the Y grid range, and remove those
' elements from the caller's pending lists. They then collect the extreme Y faces or edges into a
' dictionary keyed by Y and pass them, with any outer grid references, to
' CreateStairsFrm.DrawFaceTag1. The pending lists are passed ByRef, so each call shrinks them for
' any later dimensioning pass that reads them.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports System.Net.Mail
Imports Autodesk.Revit.DB.Structure
Imports CSRebar
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports System.Math
Imports DevExpress.XtraEditors.Filtering.Templates
Imports Autodesk
Imports Autodesk.Revit

Partial Public Class CreateStairPlanfrm
    Inherits Form

#Region "绘制尺寸标注"
    ''' <summary>
    ''' Builds the left-hand Y dimension chain; pWallList, pDoorList and pWinList come back without
    ''' the elements this chain used.
    ''' </summary>
    Private Sub DrawLtDimension(ByVal XGrid As List(Of Grid), ByVal YGrid As List(Of Grid),
                                WallList As List(Of Element),
                                DoorList As List(Of Element),
                                WinList As List(Of Element),
                                StairsList As List(Of Element),
                                ByVal viewpm As ViewPlan,
                                ByVal tempView3D As View3D,
                                ByVal DimensionTypeGrid As DimensionType,
                                ByRef pWallList As List(Of Element),
                                ByRef pDoorList As List(Of Element),
                                ByRef pWinList As List(Of Element))
        '获取X方向上的
        Dim lWallList As New List(Of Element)
        ' With an empty XGrid or YGrid no walls are chosen, and the chain then holds only stairs,
        ' doors and windows.
        If YGrid.Count > 0 AndAlso XGrid.Count > 0 Then
            ' First and Last are used as the range ends, so XGrid is expected to be ordered by X;
            ' the 0.1 foot margin keeps walls whose start lies just on or past the outer grid
            ' line.
            lWallList = WallList.Where(Function(x) x.GetMEPCurveLocationCurve.GetEndPoint(0).X > XGrid.First.Curve.GetEndPoint(0).X - 0.1).Where(Function(x) GridClass.JudgeWallDirection(x) = False).Where(Function(x) x.GetMEPCurveLocationCurve.GetEndPoint(0).X < XGrid.Last.Curve.GetEndPoint(0).X + 0.1).ToList
            ' The walls kept above are narrowed to those whose start also lies within the Y grid
            ' range, so only walls inside the grid box remain.
            lWallList = lWallList.Where(Function(x) x.GetMEPCurveLocationCurve.GetEndPoint(0).Y > YGrid.First.Curve.GetEndPoint(0).Y - 0.1).Where(Function(x) GridClass.JudgeWallDirection(x) = False).Where(Function(x) x.GetMEPCurveLocationCurve.GetEndPoint(0).Y < YGrid.Last.Curve.GetEndPoint(0).Y + 0.1).ToList
        End If

        '修改20220517  先只取轴网孔洞范围的
        Dim lDoorList As New List(Of Element)
        ' Doors and windows are tested only against the Y grid range of their host's start point,
        ' so their X position is not checked.
        If YGrid.Count > 0 Then
            ' Hosts without a LocationCurve are dropped before GetMEPCurveLocationCurve is called
            ' on them.
            lDoorList = DoorList.Where(Function(x) x.GetHost Is Nothing = False).Where(Function(x) x.GetHost.Location IsNot Nothing AndAlso TypeOf x.GetHost.Location Is LocationCurve AndAlso x.GetHost.GetMEPCurveLocationCurve.GetEndPoint(0).Y > YGrid.First.Curve.GetEndPoint(0).Y - 0.1 AndAlso
                                                       x.GetHost.GetMEPCurveLocationCurve.GetEndPoint(0).Y < YGrid.Last.Curve.GetEndPoint(0).Y + 0.1).ToList
            ' Windows go into the same list as doors, so lDoorList holds both kinds from here on.
            lDoorList.AddRange(WinList.Where(Function(x) x.GetHost Is Nothing = False).Where(Function(x) x.GetHost.Location IsNot Nothing AndAlso TypeOf x.GetHost.Location Is LocationCurve AndAlso x.GetHost.GetMEPCurveLocationCurve.GetEndPoint(0).Y > YGrid.First.Curve.GetEndPoint(0).Y - 0.1 AndAlso
                                                       x.GetHost.GetMEPCurveLocationCurve.GetEndPoint(0).Y < YGrid.Last.Curve.GetEndPoint(0).Y + 0.1).ToList)
        End If

        '去除已经绘制的墙和门跟窗图元
        pWallList = pWallList.Except(lWallList).ToList
        ' Reassigning the ByRef lists hands the caller new lists without the elements this chain
        ' dimensions.
        pDoorList = pDoorList.Except(lDoorList).ToList
        ' lDoorList also holds the windows, so subtracting it here removes the windows used by
        ' this chain.
        pWinList = pWinList.Except(lDoorList).ToList

        '储存选择的点面字典
        Dim FaceDic As New Dictionary(Of Double, Object)

        '循环取墙面的
        For Each vaWall In lWallList
            ' FaceDic is keyed by Y, and a candidate is added only when IsZContains does not match
            ' its Y against the existing keys with tolerance argument 1. Each wall adds up to two
            ' entries, the largest and the smallest face taken from its faces listed for BasisY.
            Dim allfaceBasis2 = CreateStairsFrm.GetFaceList(doc, vaWall, XYZ.BasisY)
            Dim face As PlanarFace = CreateStairsFrm.GetMaxFaceByBasisY(allfaceBasis2)
            If face IsNot Nothing Then If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, face.Origin.Y, 1) Then FaceDic.Add(face.Origin.Y, face)
            Dim faceMin As PlanarFace = CreateStairsFrm.GetMinFaceByBasisY(allfaceBasis2)
            If faceMin IsNot Nothing Then If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, faceMin.Origin.Y, 1) Then FaceDic.Add(faceMin.Origin.Y, faceMin)
        Next

        '循环取楼梯的。
        For Each vaStair In StairsList
            ' Only Stairs elements are measured, and those hidden in the plan view are skipped so
            ' the chain matches what is drawn.
            If TypeOf vaStair Is Stairs Then
                If vaStair.IsHidden(viewpm) Then Continue For
                ' Each run is measured on its own, using its edges instead of faces, and its key
                ' is the Y of the edge's start point.
                For Each vaFamily In CType(vaStair, Stairs).GetStairsRuns
                    Dim StairsRun = doc.GetElement(vaFamily)
                    Dim allfaceBasis2 = CreateStairsFrm.GetAllEdgeList(doc, StairsRun)
                    Dim face As Edge = CreateStairsFrm.GetMaxFaceByBasisY(allfaceBasis2)
                    If face IsNot Nothing Then If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, face.AsCurve.GetEndPoint(0).Y, 1) Then FaceDic.Add(face.AsCurve.GetEndPoint(0).Y, face)
                    Dim faceMin As Edge = CreateStairsFrm.GetMinFaceByBasisY(allfaceBasis2)
                    If faceMin IsNot Nothing Then If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, faceMin.AsCurve.GetEndPoint(0).Y, 1) Then FaceDic.Add(faceMin.AsCurve.GetEndPoint(0).Y, faceMin)
                Next
            End If
        Next

        ' Doors and windows without a host FamilyInstance.Host are skipped.
        For Each vaDoor In lDoorList
            Dim doorHost = CType(vaDoor, FamilyInstance).Host
            If doorHost Is Nothing Then Continue For
            Dim doorFaceList = CreateStairsFrm.GetAllEdgeList(doc, vaDoor)
            Dim hostFaceList = CreateStairsFrm.GetAllEdgeList(doc, doorHost)
            Dim face As Edge = CreateStairsFrm.GetMaxFaceByBasisY(doorFaceList)
            If face IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, face.AsCurve.GetEndPoint(0).Y, 1) Then
                    ' When the host has an edge within 1/304.8 feet (one millimetre) of the
                    ' opening edge's Y, that host edge is dimensioned in place of the opening's
                    ' own edge.
                    Dim edgeHost = CreateStairsFrm.GetEdgeByY(hostFaceList, face.AsCurve.GetEndPoint(0).Y, 1 / 304.8)
                    If edgeHost IsNot Nothing Then
                        FaceDic.Add(edgeHost.AsCurve.GetEndPoint(0).Y, edgeHost)
                    Else
                        ' When no host edge is found, the opening's own edge is used instead.
                        FaceDic.Add(face.AsCurve.GetEndPoint(0).Y, face)
                    End If
                End If
            End If

            ' The smallest-Y edge of the opening follows the same rule: the host edge is preferred
            ' and the opening's edge is used when none matches.
            Dim faceMin As Edge = CreateStairsFrm.GetMinFaceByBasisY(doorFaceList)
            If faceMin IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, faceMin.AsCurve.GetEndPoint(0).Y, 1) Then
                    Dim edgeHost = CreateStairsFrm.GetEdgeByY(hostFaceList, faceMin.AsCurve.GetEndPoint(0).Y, 1 / 304.8)
                    If edgeHost IsNot Nothing Then
                        FaceDic.Add(edgeHost.AsCurve.GetEndPoint(0).Y, edgeHost)
                    Else
                        FaceDic.Add(faceMin.AsCurve.GetEndPoint(0).Y, faceMin)
                    End If
                End If
            End If
        Next

        ' The grid references go in a separate array from the faces and edges in FaceDic, and both
        ' are handed to DrawFaceTag1.
        Dim refArr As New ReferenceArray
        '轴线
        If YGrid.Count > 1 Then
            ' The first and last Y grids are added only when no collected face already sits at
            ' their Y, so the chain never holds two references at the same level. With only one Y
            ' grid, no grid is added at all.
            If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, YGrid.First.Curve.GetEndPoint(0).Y, 1) Then refArr.Append(New Reference(YGrid.First))
            If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, YGrid.Last.Curve.GetEndPoint(0).Y, 1) Then refArr.Append(New Reference(YGrid.Last))
        End If

        Dim lineLocation As Line
        ' The dimension line runs along BasisY and sits 1.3123359580052494 feet to the left of the
        ' crop box's minimum X.
        lineLocation = Line.CreateUnbound(New XYZ(viewpm.CropBox.Min.X - 1.3123359580052494, viewpm.CropBox.Min.Y, viewpm.CropBox.Min.Z), XYZ.BasisY)

        ' DrawFaceTag1 receives the view, the dimension type, every collected face or edge, the
        ' placement line and the grid references.
        Dim aaa3 = CreateStairsFrm.DrawFaceTag1(doc, viewpm, DimensionTypeGrid, FaceDic.Values.ToList, lineLocation, refArr)
    End Sub

    ''' <summary>
    ''' Mirrors DrawLtDimension step for step, and only the placement line differs, so any change to
    ''' the selection or collection rules must be made in both methods.
    ''' </summary>
    Private Sub DrawRtDimension(ByVal XGrid As List(Of Grid), ByVal YGrid As List(Of Grid), ByVal WallList As List(Of Element), ByVal DoorList As List(Of Element), ByVal WinList As List(Of Element), ByVal StairsList As List(Of Element), ByVal viewpm As ViewPlan, ByVal tempView3D As View3D, ByVal DimensionTypeGrid As DimensionType, ByRef pWallList As List(Of Element), ByRef pDoorList As List(Of Element), ByRef pWinList As List(Of Element))
        '获取X方向上的
        Dim lWallList As New List(Of Element)
        ' Uses the same grid-box wall filter as the left chain, so an element that passes here has
        ' already been removed from the pending lists if the left chain ran first.
        If YGrid.Count > 0 AndAlso XGrid.Count > 0 Then
            lWallList = WallList.Where(Function(x) x.GetMEPCurveLocationCurve.GetEndPoint(0).X > XGrid.First.Curve.GetEndPoint(0).X - 0.1).Where(Function(x) GridClass.JudgeWallDirection(x) = False).Where(Function(x) x.GetMEPCurveLocationCurve.GetEndPoint(0).X < XGrid.Last.Curve.GetEndPoint(0).X + 0.1).ToList
            lWallList = lWallList.Where(Function(x) x.GetMEPCurveLocationCurve.GetEndPoint(0).Y > YGrid.First.Curve.GetEndPoint(0).Y - 0.1).Where(Function(x) GridClass.JudgeWallDirection(x) = False).Where(Function(x) x.GetMEPCurveLocationCurve.GetEndPoint(0).Y < YGrid.Last.Curve.GetEndPoint(0).Y + 0.1).ToList
        End If

        '修改20220517  先只取轴网孔洞范围的
        Dim lDoorList As New List(Of Element)
        ' Doors and windows are again matched only by their host's Y against the Y grid range.
        If YGrid.Count > 0 Then
            lDoorList = DoorList.Where(Function(x) x.GetHost Is Nothing = False).Where(Function(x) x.GetHost.Location IsNot Nothing AndAlso TypeOf x.GetHost.Location Is LocationCurve AndAlso x.GetHost.GetMEPCurveLocationCurve.GetEndPoint(0).Y > YGrid.First.Curve.GetEndPoint(0).Y - 0.1 AndAlso
                                                       x.GetHost.GetMEPCurveLocationCurve.GetEndPoint(0).Y < YGrid.Last.Curve.GetEndPoint(0).Y + 0.1).ToList
            lDoorList.AddRange(WinList.Where(Function(x) x.GetHost Is Nothing = False).Where(Function(x) x.GetHost.Location IsNot Nothing AndAlso TypeOf x.GetHost.Location Is LocationCurve AndAlso x.GetHost.GetMEPCurveLocationCurve.GetEndPoint(0).Y > YGrid.First.Curve.GetEndPoint(0).Y - 0.1 AndAlso
                                                       x.GetHost.GetMEPCurveLocationCurve.GetEndPoint(0).Y < YGrid.Last.Curve.GetEndPoint(0).Y + 0.1).ToList)
        End If

        '去除已经绘制的墙和门跟窗图元
        pWallList = pWallList.Except(lWallList).ToList
        ' Running this chain after the left one subtracts the same elements again, and the pending
        ' lists simply stay without them.
        pDoorList = pDoorList.Except(lDoorList).ToList
        pWinList = pWinList.Except(lDoorList).ToList

        '储存选择的点面字典
        Dim FaceDic As New Dictionary(Of Double, Object)

        '循环取墙面的
        For Each vaWall In lWallList
            ' Keeps each wall's largest and smallest face by the same Y-keyed rule as the left
            ' chain.
            Dim allfaceBasis2 = CreateStairsFrm.GetFaceList(doc, vaWall, XYZ.BasisY)
            Dim face As PlanarFace = CreateStairsFrm.GetMaxFaceByBasisY(allfaceBasis2)
            If face IsNot Nothing Then If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, face.Origin.Y, 1) Then FaceDic.Add(face.Origin.Y, face)
            Dim faceMin As PlanarFace = CreateStairsFrm.GetMinFaceByBasisY(allfaceBasis2)
            If faceMin IsNot Nothing Then If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, faceMin.Origin.Y, 1) Then FaceDic.Add(faceMin.Origin.Y, faceMin)
        Next

        '循环取楼梯的。
        For Each vaStair In StairsList
            If TypeOf vaStair Is Stairs Then
                ' Hidden stairs are skipped here as well, so both chains measure the same visible
                ' runs.
                If vaStair.IsHidden(viewpm) Then Continue For
                For Each vaFamily In CType(vaStair, Stairs).GetStairsRuns
                    Dim StairsRun = doc.GetElement(vaFamily)
                    Dim allfaceBasis2 = CreateStairsFrm.GetAllEdgeList(doc, StairsRun)
                    Dim face As Edge = CreateStairsFrm.GetMaxFaceByBasisY(allfaceBasis2)
                    If face IsNot Nothing Then If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, face.AsCurve.GetEndPoint(0).Y, 1) Then FaceDic.Add(face.AsCurve.GetEndPoint(0).Y, face)
                    Dim faceMin As Edge = CreateStairsFrm.GetMinFaceByBasisY(allfaceBasis2)
                    If faceMin IsNot Nothing Then If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, faceMin.AsCurve.GetEndPoint(0).Y, 1) Then FaceDic.Add(faceMin.AsCurve.GetEndPoint(0).Y, faceMin)
                Next
            End If
        Next

        ' Snaps each opening edge to a host edge within one millimetre before falling back to the
        ' opening's own edge.
        For Each vaDoor In lDoorList
            Dim doorHost = CType(vaDoor, FamilyInstance).Host
            If doorHost Is Nothing Then Continue For
            Dim doorFaceList = CreateStairsFrm.GetAllEdgeList(doc, vaDoor)
            Dim hostFaceList = CreateStairsFrm.GetAllEdgeList(doc, doorHost)
            Dim face As Edge = CreateStairsFrm.GetMaxFaceByBasisY(doorFaceList)
            If face IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, face.AsCurve.GetEndPoint(0).Y, 1) Then
                    Dim edgeHost = CreateStairsFrm.GetEdgeByY(hostFaceList, face.AsCurve.GetEndPoint(0).Y, 1 / 304.8)
                    If edgeHost IsNot Nothing Then
                        FaceDic.Add(edgeHost.AsCurve.GetEndPoint(0).Y, edgeHost)
                    Else
                        FaceDic.Add(face.AsCurve.GetEndPoint(0).Y, face)
                    End If
                End If
            End If

            Dim faceMin As Edge = CreateStairsFrm.GetMinFaceByBasisY(doorFaceList)
            If faceMin IsNot Nothing Then
                If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, faceMin.AsCurve.GetEndPoint(0).Y, 1) Then
                    Dim edgeHost = CreateStairsFrm.GetEdgeByY(hostFaceList, faceMin.AsCurve.GetEndPoint(0).Y, 1 / 304.8)
                    If edgeHost IsNot Nothing Then
                        FaceDic.Add(edgeHost.AsCurve.GetEndPoint(0).Y, edgeHost)
                    Else
                        FaceDic.Add(faceMin.AsCurve.GetEndPoint(0).Y, faceMin)
                    End If
                End If
            End If
        Next

        Dim refArr As New ReferenceArray
        '轴线
        If YGrid.Count > 1 Then
            ' Adds a grid reference only when no collected face already matches that grid's Y.
            If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, YGrid.First.Curve.GetEndPoint(0).Y, 1) Then refArr.Append(New Reference(YGrid.First))
            If Not CreateStairsFrm.IsZContains(FaceDic.Keys.ToList, YGrid.Last.Curve.GetEndPoint(0).Y, 1) Then refArr.Append(New Reference(YGrid.Last))
        End If

        Dim lineLocation As Line
        ' This chain is placed 1.3123359580052494 feet to the right of the crop box's maximum X,
        ' mirroring the left chain's offset.
        lineLocation = Line.CreateUnbound(New XYZ(viewpm.CropBox.Max.X + 1.3123359580052494, viewpm.CropBox.Max.Y, viewpm.CropBox.Max.Z), XYZ.BasisY)

        ' Draws the right-hand chain from the same kind of face list and grid references as the
        ' left one.
        Dim aaa3 = CreateStairsFrm.DrawFaceTag1(doc, viewpm, DimensionTypeGrid, FaceDic.Values.ToList, lineLocation, refArr)
    End Sub
#End Region
End Class
