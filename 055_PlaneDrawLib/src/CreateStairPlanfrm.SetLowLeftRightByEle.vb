' Computes three edges of a boundary around a staircase in a plan view from the walls, hosted
' doors and columns around it. SetLowYByEle finds a lower Y below LastY, and SetLeftXByEle and
' SetRightXByEle find left and right X limits around LastX and FirstX, each confined to the span
' along the other axis. Each method offsets the nearest qualifying wall by exp, adds door and
' column extents, and keeps the extreme value. When nothing qualifies it falls back to the
' staircase box plus exp. Filtered lists and candidate values go back through ByRef arguments, and
' NumList is cleared and refilled on every call.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports PlaneDrawLib.CreateStairsFrm
Imports PlaneDrawLib.GridClass

Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form

#Region "给楼梯添加填充"
    ''' <summary>
    ''' Candidate walls are those for which JudgeWallDirection returns True, that sit inside
    ''' minPtX..maxPtX and whose left-top point lies below LastY; minPtY ends as the smallest
    ''' candidate Y.
    ''' </summary>
    Private Sub SetLowYByEle(ByVal tempView As ViewPlan, ByVal sc As Staircases, ByVal LastY As Double, ByVal minPtX As Double, ByVal maxPtX As Double, ByVal exp As Double, ByVal WallList As List(Of Element), ByVal DoorList As List(Of Element), ByVal ColList As List(Of Element), ByRef topWallList As List(Of Element), ByRef topDoorList As List(Of Element), ByRef topColList As List(Of Element), ByRef NumList As List(Of Double), ByRef minPtY As Double)
        ' The left-bottom X must be at least minPtX, but only one of the two top corners needs to
        ' be within maxPtX.
        topWallList = (From x In WallList Where GetLeftBottomPointByWall(tempView, x).X >= minPtX AndAlso (GetLeftTopPointByWall(tempView, x).X <= maxPtX Or GetRightTopPointByWall(tempView, x).X <= maxPtX) AndAlso JudgeWallDirection(x) = True AndAlso (LastY > GetLeftTopPointByWall(tempView, x).Y)).ToList
        NumList.Clear()
        ' The sort is ascending on Max.Y, so First is the wall whose top edge is lowest; the
        ' stable sort keeps input order on ties.
        topWallList = topWallList.OrderBy(Function(b) b.BoundingBox(tempView).Max.Y).ToList
        If topWallList.Count > 0 Then
            '标点最上一个墙的底部
            Dim bottomWall = topWallList.First
            If True Then
                ' CType throws for any door element that is not a FamilyInstance. AndAlso
                ' short-circuits, so unhosted doors never reach JudgeWallDirection. Doors are kept
                ' by host direction and by a top at or above the chosen wall's top, with no
                ' X-range test.
                topDoorList = (From x In DoorList Where (Not CType(x, FamilyInstance).Host Is Nothing) AndAlso JudgeWallDirection(TryCast(x, FamilyInstance).Host) = True AndAlso x.BoundingBox(tempView).Max.Y >= bottomWall.BoundingBox(tempView).Max.Y).ToList
                topColList = (From x In ColList Where x.BoundingBox(tempView).Min.X <= maxPtX AndAlso x.BoundingBox(tempView).Max.X >= minPtX AndAlso x.BoundingBox(tempView).Max.Y >= bottomWall.BoundingBox(tempView).Max.Y).ToList
            End If
            ' Example: a wall Min.Y of 10 with exp 0.5 gives 9.5; with a door top at 12 and a
            ' column top at 8, NumList.Min yields 8.
            NumList.Add(topWallList.First.BoundingBox(tempView).Min.Y - exp)
            NumList.AddRange(topDoorList.Select(Function(x) x.BoundingBox(tempView).Max.Y).ToList)
            NumList.AddRange(topColList.Select(Function(x) x.BoundingBox(tempView).Max.Y).ToList)
        Else
            ' With no wall, the candidates are doors and columns overlapping the X span whose tops
            ' are under LastY; doors need a strict comparison, while columns may equal LastY.
            topDoorList = (From x In DoorList Where (Not CType(x, FamilyInstance).Host Is Nothing) AndAlso x.BoundingBox(tempView).Min.X <= maxPtX AndAlso x.BoundingBox(tempView).Max.X >= minPtX AndAlso JudgeWallDirection(CType(x, FamilyInstance).Host) = True AndAlso (LastY > x.BoundingBox(tempView).Max.Y)).ToList
            topColList = (From x In ColList Where x.BoundingBox(tempView).Max.Y <= LastY AndAlso x.BoundingBox(tempView).Min.X <= maxPtX AndAlso x.BoundingBox(tempView).Max.X >= minPtX).ToList
            NumList.AddRange(topDoorList.Select(Function(x) x.BoundingBox(tempView).Max.Y).ToList)
            NumList.AddRange(topColList.Select(Function(x) x.BoundingBox(tempView).Max.Y).ToList)
        End If
        ' The Count check keeps Min off an empty list, where it would throw. Example fallback: a
        ' box Min.Y of 3.0 with exp 0.5 gives 2.5.
        If NumList.Count > 0 Then
            minPtY = NumList.Min
        Else
            minPtY = sc.Box.Min.Y - exp
        End If
    End Sub
    ''' <summary>
    ''' Same scheme along X for the left side: walls where JudgeWallDirection is False, left-top X
    ''' at or left of LastX and right-top Y inside minPtY..maxPtY; minPtX ends as the smallest
    ''' candidate X.
    ''' </summary>
    Private Sub SetLeftXByEle(ByVal tempView As ViewPlan, ByVal sc As Staircases, ByVal LastX As Double, ByVal minPtY As Double, ByVal maxPtY As Double, ByVal exp As Double, ByVal WallList As List(Of Element), ByVal DoorList As List(Of Element), ByVal ColList As List(Of Element), ByRef topWallList As List(Of Element), ByRef topDoorList As List(Of Element), ByRef topColList As List(Of Element), ByRef NumList As List(Of Double), ByRef minPtX As Double)
        topWallList = (From x In WallList Where GetLeftTopPointByWall(tempView, x).X <= LastX AndAlso GetLeftTopPointByWall(tempView, x).Y >= minPtY AndAlso JudgeWallDirection(x) = False AndAlso GetRightTopPointByWall(tempView, x).Y >= minPtY AndAlso GetRightTopPointByWall(tempView, x).Y <= maxPtY).ToList
        NumList.Clear()
        ' First is the wall with the smallest Max.X, and that Max.X is the threshold that door and
        ' column right edges must reach.
        topWallList = topWallList.OrderBy(Function(b) b.BoundingBox(tempView).Max.X).ToList
        If topWallList.Count > 0 Then
            '标点最左一个墙的右侧
            Dim RightWall = topWallList.First
            If True Then
                topDoorList = (From x In DoorList Where (Not CType(x, FamilyInstance).Host Is Nothing) AndAlso JudgeWallDirection(TryCast(x, FamilyInstance).Host) = False AndAlso x.BoundingBox(tempView).Max.X >= RightWall.BoundingBox(tempView).Max.X).ToList
                topColList = (From x In ColList Where x.BoundingBox(tempView).Max.Y <= maxPtY AndAlso x.BoundingBox(tempView).Min.Y >= minPtY AndAlso x.BoundingBox(tempView).Max.X >= RightWall.BoundingBox(tempView).Max.X).ToList
            End If
            ' Example: a wall Min.X of 4 with exp 0.5 gives 3.5; with a door right edge at 6,
            ' minPtX becomes 3.5.
            NumList.Add(topWallList.First.BoundingBox(tempView).Min.X - exp)
            NumList.AddRange(topDoorList.Select(Function(x) x.BoundingBox(tempView).Max.X).ToList)
            NumList.AddRange(topColList.Select(Function(x) x.BoundingBox(tempView).Max.X).ToList)
        Else
            ' Without walls, doors and columns lying wholly within the Y span and ending left of
            ' LastX supply the candidates.
            topDoorList = (From x In DoorList Where (Not CType(x, FamilyInstance).Host Is Nothing) AndAlso x.BoundingBox(tempView).Max.Y <= maxPtY AndAlso x.BoundingBox(tempView).Min.Y >= minPtY AndAlso JudgeWallDirection(CType(x, FamilyInstance).Host) = False AndAlso (LastX > x.BoundingBox(tempView).Max.X)).ToList
            topColList = (From x In ColList Where x.BoundingBox(tempView).Max.X <= LastX AndAlso x.BoundingBox(tempView).Max.Y <= maxPtY AndAlso x.BoundingBox(tempView).Min.Y >= minPtY).ToList
            NumList.AddRange(topDoorList.Select(Function(x) x.BoundingBox(tempView).Max.X).ToList)
            NumList.AddRange(topColList.Select(Function(x) x.BoundingBox(tempView).Max.X).ToList)
        End If
        ' Fallback is the staircase box's Min.X less exp.
        If NumList.Count > 0 Then
            minPtX = NumList.Min
        Else
            minPtX = sc.Box.Min.X - exp
        End If
    End Sub
    ''' <summary>
    ''' Mirror of SetLeftXByEle for the right side: walls whose left-top X is at or beyond FirstX,
    ''' taking left edges of doors and columns and the wall's Max.X plus exp; maxPtX ends as the
    ''' largest candidate.
    ''' </summary>
    Private Sub SetRightXByEle(ByVal tempView As ViewPlan, ByVal sc As Staircases, ByVal FirstX As Double, ByVal minPtY As Double, ByVal maxPtY As Double, ByVal exp As Double, ByVal WallList As List(Of Element), ByVal DoorList As List(Of Element), ByVal ColList As List(Of Element), ByRef topWallList As List(Of Element), ByRef topDoorList As List(Of Element), ByRef topColList As List(Of Element), ByRef NumList As List(Of Double), ByRef maxPtX As Double)
        topWallList = (From x In WallList Where GetLeftTopPointByWall(tempView, x).X >= FirstX AndAlso GetLeftTopPointByWall(tempView, x).Y >= minPtY AndAlso JudgeWallDirection(x) = False AndAlso GetRightTopPointByWall(tempView, x).Y >= minPtY AndAlso GetRightTopPointByWall(tempView, x).Y <= maxPtY).ToList
        NumList.Clear()
        ' Ordered by Min.X, so First is the wall starting furthest left; its Max.X is then the
        ' threshold used for doors and columns.
        topWallList = topWallList.OrderBy(Function(b) b.BoundingBox(tempView).Min.X).ToList
        If topWallList.Count > 0 Then
            '标点最左一个墙的右侧
            Dim RightWall = topWallList.First
            If True Then
                topDoorList = (From x In DoorList Where (Not CType(x, FamilyInstance).Host Is Nothing) AndAlso JudgeWallDirection(TryCast(x, FamilyInstance).Host) = False AndAlso x.BoundingBox(tempView).Max.X >= RightWall.BoundingBox(tempView).Max.X).ToList
                ' Columns must begin at or right of the wall's Max.X, whereas doors only need
                ' their right edge to reach it.
                topColList = (From x In ColList Where x.BoundingBox(tempView).Max.Y <= maxPtY AndAlso x.BoundingBox(tempView).Min.Y >= minPtY AndAlso x.BoundingBox(tempView).Min.X >= RightWall.BoundingBox(tempView).Max.X).ToList
            End If
            ' Example: a wall Max.X of 20 with exp 0.5 gives 20.5; door left edge 25 and column
            ' left edge 22 make NumList.Max return 25.
            NumList.Add(topWallList.First.BoundingBox(tempView).Max.X + exp)
            NumList.AddRange(topDoorList.Select(Function(x) x.BoundingBox(tempView).Min.X).ToList)
            NumList.AddRange(topColList.Select(Function(x) x.BoundingBox(tempView).Min.X).ToList)
        Else
            ' With no wall, doors must start strictly beyond FirstX, while columns may start
            ' exactly at it.
            topDoorList = (From x In DoorList Where (Not CType(x, FamilyInstance).Host Is Nothing) AndAlso x.BoundingBox(tempView).Max.Y <= maxPtY AndAlso x.BoundingBox(tempView).Min.Y >= minPtY AndAlso JudgeWallDirection(CType(x, FamilyInstance).Host) = False AndAlso (FirstX < x.BoundingBox(tempView).Min.X)).ToList
            topColList = (From x In ColList Where x.BoundingBox(tempView).Min.X >= FirstX AndAlso x.BoundingBox(tempView).Max.Y <= maxPtY AndAlso x.BoundingBox(tempView).Min.Y >= minPtY).ToList
            NumList.AddRange(topDoorList.Select(Function(x) x.BoundingBox(tempView).Min.X).ToList)
            NumList.AddRange(topColList.Select(Function(x) x.BoundingBox(tempView).Min.X).ToList)
        End If
        ' Fallback is the staircase box's Max.X plus exp, e.g. 30 + 0.5 = 30.5.
        If NumList.Count > 0 Then
            maxPtX = NumList.Max
        Else
            maxPtX = sc.Box.Max.X + exp
        End If
    End Sub
#End Region

End Class
