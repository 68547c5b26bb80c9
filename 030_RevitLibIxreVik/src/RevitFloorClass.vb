' Maps Revit levels and elements onto the project's floor levels. Floor levels are the floor
' definitions that RevitDBOClass.GetRevitFloor returns; levels with an empty floor-number property
' count as ordinary levels. GetProjectFloorLevel builds the floor list and, for each floor, a
' keyed group of the ordinary levels lying between it and the next floor. GetFloorLevels keeps
' both in shared fields and hands out copies. The GetFloorLevel overloads snap a level or an
' elevation to the floor bracket holding it, relying on the list's order. GetLastFloorLevel and
' GetNextFloorLevel step one place down or up, and the element methods turn an element's level or
' geometry into a floor.
Imports System.Collections.Generic
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports RevitGeometryLib

Public Class RevitFloorClass
    '所有楼层标高
    Private Shared m_Levels As List(Of Level) = Nothing
    '标高的梁柱板构件集合
    Private Shared m_LevelCol As Microsoft.VisualBasic.Collection = Nothing

    '工程楼层标高
    Private Shared m_PrjLevels As List(Of Level) = Nothing
    '工程标高的梁柱板构件集合
    Private Shared m_PrjLevelCol As Microsoft.VisualBasic.Collection = Nothing

    ''' <summary>
    ''' Drops every cached list and grouping, so the next GetFloorLevels or GetProjectFloorLevel
    ''' call rebuilds from the document. Lists are emptied before they are released. A caller still
    ''' holding the list that GetProjectFloorLevel returned directly therefore sees it emptied. The
    ''' copies returned by GetFloorLevels keep their contents.
    ''' </summary>
    Public Shared Sub ClearFloorLevels()
        If Not m_Levels Is Nothing Then
            m_Levels.Clear()
            m_Levels = Nothing
        End If

        If Not m_LevelCol Is Nothing Then
            m_LevelCol.Clear()
            m_LevelCol = Nothing
        End If
        If Not m_PrjLevels Is Nothing Then
            m_PrjLevels.Clear()
            m_PrjLevels = Nothing
        End If

        If Not m_PrjLevelCol Is Nothing Then
            m_PrjLevelCol.Clear()
            m_PrjLevelCol = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds, or returns from the shared cache, the floor levels of the whole document in the
    ''' order GetRevitFloor yields them. Once m_PrjLevels is set, any later call returns it
    ''' unchanged until ClearFloorLevels, or a GetFloorLevels call with IsPro False, resets it. This
    ''' holds even if the other overload built it from a different level list. The returned list is
    ''' the cache itself, not a copy.
    ''' </summary>
    Public Shared Function GetProjectFloorLevel(ByVal doc As Document) As List(Of Level)
        If Not m_PrjLevels Is Nothing Then
            Return m_PrjLevels
        End If
        m_PrjLevels = New List(Of Level)
        ' The grouping collection is recreated together with the list, so both always describe the
        ' same set of floors.
        m_PrjLevelCol = New Microsoft.VisualBasic.Collection
        Dim floors As List(Of FloorDefinition) = Nothing
        floors = RevitDBOClass.GetRevitFloor(doc)
        If Not floors Is Nothing AndAlso floors.Count > 0 Then
            For i As Integer = 0 To floors.Count - 1
                ' Each floor definition's element id is resolved back to its Level; the Add relies
                ' on an implicit conversion from Element to Level.
                m_PrjLevels.Add(doc.GetElement(floors(i).mElementId))
            Next
        End If
        ' Only ordinary levels, those without a floor number, are grouped under floors.
        Dim ListAllLevels As List(Of Level) = GetNonFloorNumLevels(doc)
        For i As Integer = 0 To m_PrjLevels.Count - 1
            Dim prjLevel As Level = m_PrjLevels(i)
            Dim prjLevel1 As Level = Nothing
            ' The last floor is paired with itself. IsBetweenTwoLevels rejects equal bounds, so no
            ' ordinary level above the top floor is grouped anywhere.
            If Not i + 1 > m_PrjLevels.Count - 1 Then
                prjLevel1 = m_PrjLevels(i + 1)
            Else
                prjLevel1 = m_PrjLevels(i)
            End If
            ' When there are no ordinary levels no group is stored at all, so a lookup in
            ' m_PrjLevelCol by floor id then finds nothing.
            If Not ListAllLevels Is Nothing AndAlso ListAllLevels.Count > 0 Then
                Dim colLevels As New Microsoft.VisualBasic.Collection
                For Each oneLevel As Level In ListAllLevels
                    If RevitFloorClass.IsBetweenTwoLevels(oneLevel, prjLevel, prjLevel1) Then
                        colLevels.Add(oneLevel)
                    Else
                        ' Ordinary levels below the first floor join the first floor's group.
                        ' Example: with floors at 0, 3.5 and 7 and ordinary levels at -1, 2 and 8,
                        ' floor 0 gets -1 and 2. Floors 3.5 and 7 get empty groups, and 8 is left
                        ' out.
                        If oneLevel.Elevation < m_PrjLevels(0).Elevation Then
                            If prjLevel.Elevation = m_PrjLevels(0).Elevation Then
                                colLevels.Add(oneLevel)
                            End If
                        End If

                    End If
                Next
                ' The key is the floor's id as text, so a floor listed twice keeps only its first
                ' group.
                If m_PrjLevelCol.Contains(CStr(prjLevel.Id.IntegerValue)) Then
                Else
                    m_PrjLevelCol.Add(colLevels, CStr(prjLevel.Id.IntegerValue))
                End If
            End If
        Next
        Return m_PrjLevels
    End Function
    ''' <summary>
    ''' Same build as the document-wide overload, except that both the floor definitions and the
    ''' ordinary levels come from the caller's level list. It shares the same cache, so which source
    ''' filled it depends on which overload ran first after a reset.
    ''' </summary>
    Public Shared Function GetProjectFloorLevel(ByVal doc As Document, ByVal listLevels As List(Of Element)) As List(Of Level)
        If Not m_PrjLevels Is Nothing Then
            Return m_PrjLevels
        End If
        m_PrjLevels = New List(Of Level)
        m_PrjLevelCol = New Microsoft.VisualBasic.Collection
        Dim floors As List(Of FloorDefinition) = Nothing
        floors = RevitDBOClass.GetRevitFloor(doc, listLevels)
        If Not floors Is Nothing AndAlso floors.Count > 0 Then
            For i As Integer = 0 To floors.Count - 1
                m_PrjLevels.Add(doc.GetElement(floors(i).mElementId))
            Next
        End If
        Dim ListAllLevels As List(Of Level) = GetNonFloorNumLevels(doc, listLevels)
        For i As Integer = 0 To m_PrjLevels.Count - 1
            Dim prjLevel As Level = m_PrjLevels(i)
            Dim prjLevel1 As Level = Nothing
            If Not i + 1 > m_PrjLevels.Count - 1 Then
                prjLevel1 = m_PrjLevels(i + 1)
            Else
                prjLevel1 = m_PrjLevels(i)
            End If
            If Not ListAllLevels Is Nothing AndAlso ListAllLevels.Count > 0 Then
                Dim colLevels As New Microsoft.VisualBasic.Collection
                For Each oneLevel As Level In ListAllLevels
                    If RevitFloorClass.IsBetweenTwoLevels(oneLevel, prjLevel, prjLevel1) Then
                        colLevels.Add(oneLevel)
                    Else
                        If oneLevel.Elevation < m_PrjLevels(0).Elevation Then
                            If prjLevel.Elevation = m_PrjLevels(0).Elevation Then
                                colLevels.Add(oneLevel)
                            End If
                        End If

                    End If
                Next
                If m_PrjLevelCol.Contains(CStr(prjLevel.Id.IntegerValue)) Then
                Else
                    m_PrjLevelCol.Add(colLevels, CStr(prjLevel.Id.IntegerValue))
                End If
            End If
        Next
        Return m_PrjLevels
    End Function

    ''' <summary>
    ''' Returns the levels whose floor-number property is missing or empty. They are taken from
    ''' listLevels when given, otherwise from every Level in the document. Each element of
    ''' listLevels is cast to Level, so that list must hold only levels.
    ''' </summary>
    Public Shared Function GetNonFloorNumLevels(ByVal doc As Document, Optional ByVal listLevels As List(Of Element) = Nothing) As List(Of Level)
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim RvtLevels As IList(Of Element) = Nothing
        If Not listLevels Is Nothing Then
            RvtLevels = listLevels
        Else
            RvtLevels = collector.OfClass(GetType(Level)).ToElements()
        End If
        ' delete those level which have family floor number property. 
        Dim ListAllLevels As List(Of Level) = New List(Of Level)
        If Not RvtLevels Is Nothing Then
            For Each lv As Element In RvtLevels
                ' The property is read twice; a Nothing value is caught by the first test before
                ' the string comparison runs.
                If RevitDBOClass.GetPropertyValue(lv, "楼层编号", doc) Is Nothing OrElse RevitDBOClass.GetPropertyValue(lv, "楼层编号", doc) = "" Then
                    ListAllLevels.Add(CType(lv, Level))
                End If
            Next
        End If
        Return ListAllLevels
    End Function
    ''' <summary>
    ''' Tests whether destLevel lies strictly between the two bounds, given in either order. Equal
    ''' bounds always give False, and a level exactly at a bound is not between. Example: bounds 7
    ''' and 3.5 take the first branch; 5 gives True, while 3.5 and 7 give False.
    ''' </summary>
    Public Shared Function IsBetweenTwoLevels(ByVal destLevel As Level, ByVal level1 As Level, ByVal level2 As Level) As Boolean
        If level1.Elevation = level2.Elevation Then Return False
        If level1.Elevation > level2.Elevation Then
            If destLevel.Elevation < level1.Elevation AndAlso destLevel.Elevation > level2.Elevation Then
                Return True
            End If
        Else
            If destLevel.Elevation > level1.Elevation AndAlso destLevel.Elevation < level2.Elevation Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Refreshes the shared floor cache from the given level list and returns a copy, so callers
    ''' may prune or reorder the result without touching the cache. It always re-points m_Levels at
    ''' m_PrjLevels. m_PrjLevels itself is rebuilt only when RevitClass.IsPro is False or after
    ''' ClearFloorLevels.
    ''' </summary>
    Public Shared Function GetFloorLevels(ByVal doc As Document, ByVal listLevels As List(Of Element)) As List(Of Level)
        ' Dropping m_PrjLevels forces GetProjectFloorLevel to rebuild; when IsPro is True the
        ' earlier result is reused as it stands.
        If RevitClass.IsPro = False Then
            m_PrjLevels = Nothing
        End If
        GetProjectFloorLevel(doc, listLevels)
        m_Levels = m_PrjLevels
        m_LevelCol = m_PrjLevelCol

        Dim floorLevels As New List(Of Level)
        For Each lv As Level In m_Levels
            floorLevels.Add(lv)
        Next
        Return floorLevels
    End Function
    '得到模型所有的楼层
    Public Shared Function GetFloorLevels(ByVal doc As Document) As List(Of Level)
        ' Returns a copy of the cached floor levels, building them from all document levels when
        ' m_Levels is empty. With IsPro False both caches are dropped first, so every call rescans
        ' the document.
        If RevitClass.IsPro = False Then
            m_PrjLevels = Nothing
            m_Levels = Nothing

        End If
        If m_Levels Is Nothing Then
            GetProjectFloorLevel(doc)
            m_Levels = m_PrjLevels
            m_LevelCol = m_PrjLevelCol
        End If
        Dim floorLevels As New List(Of Level)
        For Each lv As Level In m_Levels
            floorLevels.Add(lv)
        Next
        Return floorLevels
    End Function
    '获取楼层平面视图
    Public Shared Function GetFloorViewPs(ByVal doc As Document) As List(Of ViewPlan)
        ' Collects plan views in the views category whose view family type has the literal name or
        ' the FloorPlan view family. It skips any view carrying the excluded literal name and
        ' keeps only views Revit reports as printable. The iterator is walked to the end, so the
        ' result follows the collector's order.
        Dim listView As New List(Of ViewPlan)

        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).OfCategory(BuiltInCategory.OST_Views)
        Dim i As FilteredElementIterator = collector.GetElementIterator
        i.Reset()
        Dim viewP As ViewPlan = Nothing
        While i.MoveNext
            viewP = CType(i.Current, ViewPlan)
            Dim vP As ViewFamilyType = TryCast(doc.GetElement(viewP.GetTypeId), ViewFamilyType)

            If Not vP Is Nothing Then
                ' Either test admits a view: the type's literal name is checked first, then the
                ' view family's enum name.
                If vP.Name = "楼层平面" OrElse vP.ViewFamily.ToString = "FloorPlan" Then
                    ' A view with this literal name is left out even when it is a floor plan.
                    If viewP.Name = "场地" Then Continue While
                    If viewP.CanBePrinted = True Then
                        listView.Add(viewP)
                    End If
                End If
            End If
        End While
        Return listView
    End Function


    ''' <summary>
    ''' Narrows all floor plans from the overload above to those whose generating level has the
    ''' given level's id. When there are no plans, a new empty list is returned.
    ''' </summary>
    Public Shared Function GetFloorViewPs(ByVal doc As Document, ByVal level As Level) As List(Of ViewPlan)
        Dim listAllViewPs As List(Of ViewPlan) = GetFloorViewPs(doc)
        Dim listViewPs As New List(Of ViewPlan)
        If listAllViewPs.Count = 0 Then Return listViewPs
        For Each view As ViewPlan In listAllViewPs
            If view.GenLevel.Id = level.Id Then
                listViewPs.Add(view)
            End If
        Next
        Return listViewPs
    End Function
    ''' <summary>
    ''' Returns a floor's height as the elevation difference to the next cached floor level.
    ''' Example: floors 0, 3.5 and 7 with level 3.5 give 3.5. The loop stops one short of the end,
    ''' so the top floor and a level not in the list both get the fixed default height.
    ''' </summary>
    Public Shared Function GetFloorLevelHeight(ByVal doc As Autodesk.Revit.DB.Document, ByVal level As Level) As Double
        ' Goes through GetFloorLevels, so the cache may be rebuilt here when IsPro is False.
        Dim listFloorLevels As List(Of Level) = GetFloorLevels(doc)
        Dim lv0 As Level = level
        Dim lv1 As Level = Nothing
        For i As Integer = 0 To listFloorLevels.Count - 2
            If listFloorLevels(i).Id = lv0.Id Then
                lv1 = listFloorLevels(i + 1)
            End If
        Next
        If lv1 Is Nothing Then
            Return 9.84251968503937 '用默认的一层标高长度
        End If
        Return lv1.Elevation - lv0.Elevation
    End Function
    ''' <summary>
    ''' Snaps a level to the floor whose bracket contains it, using a tolerance of 0.0001 on
    ''' elevations. The floor list is expected in rising elevation order, since each entry's bracket
    ''' runs up to the next entry. It returns Nothing only when the pruned list is empty or no rule
    ''' matches.
    ''' </summary>
    Private Shared Function GetFloorLevel(ByVal doc As Document, ByVal FloorLevels As List(Of Level), ByVal level As Level) As Autodesk.Revit.DB.Level
        ' Other floors at the level's exact elevation are removed first, so a level that is itself
        ' a floor maps to itself rather than to an equal-height neighbour. This changes the list
        ' passed in.
        FloorLevels = GetFloorLevel(FloorLevels, level)
        If FloorLevels.Count = 0 Then Return Nothing
        Const tol As Double = 0.0001
        ' Anything below the first floor plus the tolerance maps to the first floor, so levels
        ' under the lowest floor still get a floor. Anything within tolerance of the last floor,
        ' or above it, maps to the last.
        If level.Elevation - tol < FloorLevels(0).Elevation Then Return FloorLevels(0)
        If level.Elevation + tol > FloorLevels(FloorLevels.Count - 1).Elevation Then Return FloorLevels(FloorLevels.Count - 1)
        If FloorLevels.Count = 1 Then
            Dim tempLevel As Level = FloorLevels(0)
            If level.Elevation + tol > tempLevel.Elevation Then Return tempLevel
            Return Nothing
        End If
        For i As Integer = 0 To FloorLevels.Count - 2
            Dim curLevel As Level = FloorLevels(i)
            Dim nextLevel As Level = FloorLevels(i + 1)
            ' A floor covers elevations from just under its own height to just under the next one.
            ' Example with floors 0, 3.5 and 7: a level at 5 returns 3.5, and so does one at
            ' 3.49995, because the tolerance lifts it past 3.5.
            If level.Elevation + tol > curLevel.Elevation AndAlso level.Elevation + tol < nextLevel.Elevation Then Return curLevel
        Next
        Dim lastLevel As Level = FloorLevels(FloorLevels.Count - 1)
        If GeometryGraphy.double_equals(level.Elevation, lastLevel.Elevation) Then Return lastLevel
        Return Nothing
    End Function
    '在工程标高里面查找
    Public Shared Function GetFloorLevel(ByVal doc As Document, ByVal level As Level) As Autodesk.Revit.DB.Level
        ' Looks up among all document floors. GetFloorLevels hands back a copy, so the in-place
        ' pruning never touches the cache.
        Dim floorLv As List(Of Level) = GetFloorLevels(doc)
        Return GetFloorLevel(doc, floorLv, level)
    End Function
    '在工程标高里面查找
    Public Shared Function GetFloorLevel(ByVal doc As Document, ByVal level As Level, ByVal listLevels As List(Of Element)) As Autodesk.Revit.DB.Level
        ' A Nothing level returns Nothing before any floor lookup; otherwise the floors come from
        ' the caller's level list through the cache.
        If level Is Nothing Then Return Nothing
        Dim floorLv As List(Of Level) = GetFloorLevels(doc, listLevels)
        Return GetFloorLevel(doc, floorLv, level)
    End Function
    ''' <summary>
    ''' Public form of the private lookup with identical steps. The caller's FloorLevels list loses
    ''' any other floor at the level's exact elevation, and later uses of that same list see the
    ''' change.
    ''' </summary>
    Public Shared Function GetFloorLevel(ByVal doc As Document, ByVal level As Level, ByVal FloorLevels As List(Of Level)) As Autodesk.Revit.DB.Level
        FloorLevels = GetFloorLevel(FloorLevels, level)
        If FloorLevels.Count = 0 Then Return Nothing
        Const tol As Double = 0.0001
        If level.Elevation - tol < FloorLevels(0).Elevation Then Return FloorLevels(0)
        If level.Elevation + tol > FloorLevels(FloorLevels.Count - 1).Elevation Then Return FloorLevels(FloorLevels.Count - 1)
        If FloorLevels.Count = 1 Then
            Dim tempLevel As Level = FloorLevels(0)
            If level.Elevation + tol > tempLevel.Elevation Then Return tempLevel
            Return Nothing
        End If
        For i As Integer = 0 To FloorLevels.Count - 2
            Dim curLevel As Level = FloorLevels(i)
            Dim nextLevel As Level = FloorLevels(i + 1)
            If level.Elevation + tol > curLevel.Elevation AndAlso level.Elevation + tol < nextLevel.Elevation Then Return curLevel
        Next
        Dim lastLevel As Level = FloorLevels(FloorLevels.Count - 1)
        If GeometryGraphy.double_equals(level.Elevation, lastLevel.Elevation) Then Return lastLevel
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes from FloorLevels every level with exactly the same elevation as level but a
    ''' different id, and returns the same list instance. Example: floors [0, 3.5(A), 3.5(B), 7]
    ''' with level B leave [0, B, 7].
    ''' </summary>
    Public Shared Function GetFloorLevel(ByVal FloorLevels As List(Of Level), ByVal level As Level) As List(Of Level)

        Dim listIndex As New List(Of Integer)
        ' Indices are gathered from the end downward, so removing them in that order never shifts
        ' an index still waiting to be removed.
        For i As Integer = FloorLevels.Count - 1 To 0 Step -1

            ' Exact Double equality with no tolerance, so floors at merely near-equal elevations
            ' are kept.
            If level.Elevation = FloorLevels(i).Elevation Then
                If Not level.Id = FloorLevels(i).Id Then
                    listIndex.Add(i)
                End If

            End If
        Next

        For Each index As Integer In listIndex
            FloorLevels.RemoveAt(index)
        Next
        Return FloorLevels
    End Function
    ''' <summary>
    ''' Snaps a raw elevation Z to a floor by the same tolerance rules as the level lookup, but
    ''' without removing same-height floors. The floors always come from the listLevels overload of
    ''' GetFloorLevels, even when listLevels is Nothing.
    ''' </summary>
    Public Shared Function GetFloorLevel(ByVal doc As Document, ByVal Z As Double, Optional ByVal listLevels As List(Of Element) = Nothing) As Autodesk.Revit.DB.Level
        Dim FloorLevels As List(Of Autodesk.Revit.DB.Level) = GetFloorLevels(doc, listLevels)
        If FloorLevels.Count = 0 Then Return Nothing
        Const tol As Double = 0.0001
        ' Example with floors 0, 3.5 and 7: Z of -2 returns 0, Z of 8 returns 7, and Z of 2
        ' reaches the loop and returns 0.
        If Z - tol < FloorLevels(0).Elevation Then Return FloorLevels(0)
        If Z + tol > FloorLevels(FloorLevels.Count - 1).Elevation Then Return FloorLevels(FloorLevels.Count - 1)
        If FloorLevels.Count = 1 Then
            Dim tempLevel As Autodesk.Revit.DB.Level = FloorLevels(0)
            If Z + tol > tempLevel.Elevation Then Return tempLevel
            Return Nothing
        End If
        For i As Integer = 0 To FloorLevels.Count - 2
            Dim curLevel As Autodesk.Revit.DB.Level = FloorLevels(i)
            Dim nextLevel As Autodesk.Revit.DB.Level = FloorLevels(i + 1)
            If Z + tol > curLevel.Elevation AndAlso Z + tol < nextLevel.Elevation Then Return curLevel
        Next
        Dim lastLevel As Autodesk.Revit.DB.Level = FloorLevels(FloorLevels.Count - 1)
        If GeometryGraphy.double_equals(Z, lastLevel.Elevation) Then Return lastLevel
        Return Nothing
    End Function
    ''' <summary>
    ''' Same elevation snapping against a floor list supplied by the caller; the list is only read,
    ''' not pruned.
    ''' </summary>
    Public Shared Function GetFloorLevel(ByVal doc As Document, ByVal Z As Double, ByVal FloorLevels As List(Of Level)) As Autodesk.Revit.DB.Level
        If FloorLevels.Count = 0 Then Return Nothing
        Const tol As Double = 0.0001
        If Z - tol < FloorLevels(0).Elevation Then Return FloorLevels(0)
        If Z + tol > FloorLevels(FloorLevels.Count - 1).Elevation Then Return FloorLevels(FloorLevels.Count - 1)
        If FloorLevels.Count = 1 Then
            Dim tempLevel As Autodesk.Revit.DB.Level = FloorLevels(0)
            If Z + tol > tempLevel.Elevation Then Return tempLevel
            Return Nothing
        End If
        For i As Integer = 0 To FloorLevels.Count - 2
            Dim curLevel As Autodesk.Revit.DB.Level = FloorLevels(i)
            Dim nextLevel As Autodesk.Revit.DB.Level = FloorLevels(i + 1)
            If Z + tol > curLevel.Elevation AndAlso Z + tol < nextLevel.Elevation Then Return curLevel
        Next
        Dim lastLevel As Autodesk.Revit.DB.Level = FloorLevels(FloorLevels.Count - 1)
        If GeometryGraphy.double_equals(Z, lastLevel.Elevation) Then Return lastLevel
        Return Nothing
    End Function


    '得到上一层标高
    Public Shared Function GetLastFloorLevel(ByVal doc As Document, ByVal level As Level, ByVal listLevels As List(Of Element)) As Autodesk.Revit.DB.Level
        ' Returns the floor just below level in the list built from listLevels. The first floor, a
        ' level not among the floors, and a list with fewer than two floors all return level
        ' itself.
        If level Is Nothing Then Return Nothing
        Dim floorLevels As List(Of Level) = GetFloorLevels(doc, listLevels)
        If floorLevels.Count < 2 Then Return level '有一个标高
        Dim j As Integer = 0
        For Each Lev As Level In floorLevels
            ' j is the 1-based position of Lev, so floorLevels(j - 2) is the entry just before it.
            ' Example: floors [0, 3.5, 7] and level 7 give j = 3, which returns floorLevels(1),
            ' the 3.5 floor.
            j = j + 1
            Dim lev_1 As Level = level
            If j > 1 Then
                lev_1 = floorLevels(j - 2)
            End If
            ' Matching is by integer id, so a level at a floor's height that is not itself in the
            ' list returns level unchanged.
            If Lev.Id.IntegerValue = level.Id.IntegerValue Then
                Return lev_1
            End If
        Next
        Return level
    End Function
    '得到上一层标高
    Public Shared Function GetLastFloorLevel(ByVal doc As Document, ByVal level As Level) As Autodesk.Revit.DB.Level
        ' Same downward step against all document floors taken from the cached GetFloorLevels.
        If level Is Nothing Then Return Nothing
        Dim floorLevels As List(Of Level) = GetFloorLevels(doc)
        If floorLevels.Count < 2 Then Return level '有一个标高
        Dim j As Integer = 0
        For Each Lev As Level In floorLevels
            j = j + 1
            Dim lev_1 As Level = level
            If j > 1 Then
                lev_1 = floorLevels(j - 2)
            End If
            If Lev.Id.IntegerValue = level.Id.IntegerValue Then
                Return lev_1
            End If
        Next
        Return level
    End Function
    ''' <summary>
    ''' Same downward step against the given list, using all document floors when FloorLevels is
    ''' Nothing; the list is only read.
    ''' </summary>
    Public Shared Function GetLastFloorLevel(ByVal doc As Document, ByVal level As Level, ByVal FloorLevels As List(Of Level)) As Autodesk.Revit.DB.Level
        If level Is Nothing Then Return Nothing
        If FloorLevels Is Nothing Then FloorLevels = GetFloorLevels(doc)

        If FloorLevels.Count < 2 Then Return level '有一个标高
        Dim j As Integer = 0
        For Each Lev As Level In FloorLevels
            j = j + 1
            Dim lev_1 As Level = level
            If j > 1 Then
                lev_1 = FloorLevels(j - 2)
            End If
            If Lev.Id.IntegerValue = level.Id.IntegerValue Then
                Return lev_1
            End If
        Next
        Return level
    End Function
    '在工程标高里面查找,下一层标高，不存在则返回自身
    Public Shared Function GetNextFloorLevel(ByVal doc As Document, ByVal level As Level, Optional ByVal listLevels As List(Of Element) = Nothing) As Autodesk.Revit.DB.Level
        ' Returns the floor just above level. The top floor, a level not in the list, and a list
        ' of fewer than two floors all return level itself.
        If level Is Nothing Then Return Nothing
        Dim floorLevels As List(Of Level) = GetFloorLevels(doc, listLevels)
        If floorLevels Is Nothing Then floorLevels = GetFloorLevels(doc)
        If floorLevels.Count < 2 Then Return level '有一个标高
        Dim j As Integer = 0
        For Each Lev As Level In floorLevels
            j = j + 1
            Dim lev_1 As Level = level
            ' With j 1-based, floorLevels(j) is the entry after Lev. Example: floors [0, 3.5, 7]
            ' and level 0 give j = 1, which returns 3.5. Level 7 gives j = 3, skips the assignment
            ' and returns itself.
            If j < floorLevels.Count Then
                lev_1 = floorLevels(j)
            End If
            If Lev.Id.IntegerValue = level.Id.IntegerValue Then
                Return lev_1
            End If
        Next
        Return level
    End Function
    ''' <summary>
    ''' Same upward step against the given list, or against all document floors when FloorLevels is
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetNextFloorLevel(ByVal doc As Document, ByVal level As Level, ByVal FloorLevels As List(Of Level)) As Autodesk.Revit.DB.Level
        If level Is Nothing Then Return Nothing
        If FloorLevels Is Nothing Then FloorLevels = GetFloorLevels(doc)

        If FloorLevels.Count < 2 Then Return level '有一个标高
        Dim j As Integer = 0
        For Each Lev As Level In FloorLevels
            j = j + 1
            Dim lev_1 As Level = level
            If j < FloorLevels.Count Then
                lev_1 = FloorLevels(j)
            End If
            If Lev.Id.IntegerValue = level.Id.IntegerValue Then
                Return lev_1
            End If
        Next
        Return level
    End Function

    '得到楼层编号最小的号
    Public Shared Function GetMinLay(ByVal doc As Document, ByVal ListAllLevels As List(Of Element)) As Integer
        ' Returns the smallest floor number among the floor definitions drawn from the given
        ' levels, or 0 when there are none. Each Number is converted with CInt before comparing.
        ' Seeding from the first entry rather than 0 lets a negative number win. Example: numbers
        ' -2, 1 and 5 give -2.
        Dim minLayId As Integer = 0
        Dim pFloorDefs As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc, ListAllLevels)
        Dim pfloor As FloorDefinition = New FloorDefinition()
        If pFloorDefs.Count > 0 Then
            minLayId = CInt(pFloorDefs(0).Number)

            For i As Integer = 0 To pFloorDefs.Count - 1

                If CInt(pFloorDefs(i).Number) < minLayId Then
                    minLayId = CInt(pFloorDefs(i).Number)
                End If
            Next
        End If
        Return minLayId

    End Function
    '得到楼层编号最小的号
    Public Shared Function GetMinLay(ByVal doc As Document) As Integer
        ' Same minimum over the floor definitions of the whole document.
        Dim minLayId As Integer = 0
        Dim pFloorDefs As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
        Dim pfloor As FloorDefinition = New FloorDefinition()
        If pFloorDefs.Count > 0 Then
            minLayId = CInt(pFloorDefs(0).Number)

            For i As Integer = 0 To pFloorDefs.Count - 1

                If CInt(pFloorDefs(i).Number) < minLayId Then
                    minLayId = CInt(pFloorDefs(i).Number)
                End If
            Next
        End If
        Return minLayId

    End Function
    '得到楼层编号最大的号, 
    Public Shared Function GetMaxLay(ByVal doc As Document, ByVal ListAllLevels As List(Of Element)) As Integer
        ' Largest floor number among the definitions drawn from the given levels, or 0 when there
        ' are none. Seeding from the first entry keeps an all-negative set from reporting 0.
        ' Example: numbers -2, 1 and 5 give 5.
        Dim maxLayId As Integer = 0
        Dim pFloorDefs As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc, ListAllLevels)
        Dim pfloor As FloorDefinition = New FloorDefinition()
        If pFloorDefs.Count > 0 Then
            maxLayId = CInt(pFloorDefs(0).Number)
            For i As Integer = 0 To pFloorDefs.Count - 1
                If CInt(pFloorDefs(i).Number) > maxLayId Then
                    maxLayId = CInt(pFloorDefs(i).Number)
                End If
            Next
        End If
        Return maxLayId

    End Function
    ''' <summary>
    ''' Same maximum over the floor definitions of the whole document.
    ''' </summary>
    Public Shared Function GetMaxLay(ByVal doc As Document) As Integer
        Dim maxLayId As Integer = 0
        Dim pFloorDefs As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
        Dim pfloor As FloorDefinition = New FloorDefinition()
        If pFloorDefs.Count > 0 Then
            maxLayId = CInt(pFloorDefs(0).Number)
            For i As Integer = 0 To pFloorDefs.Count - 1
                If CInt(pFloorDefs(i).Number) > maxLayId Then
                    maxLayId = CInt(pFloorDefs(i).Number)
                End If
            Next
        End If
        Return maxLayId

    End Function
    ''' <summary>
    ''' Adds elem to listElems, and to colExistWithoutLevelElems keyed by its id text, when its
    ''' bounding box places it on the floor from curLevel up to nextLevel. Both containers are kept
    ''' free of duplicates, so whichever call places an element first keeps it. The collection is
    ''' created when Nothing and reaches the caller through ByRef. Elevations are rounded to four
    ''' decimals before comparing, so tiny float noise at a level height does not move an element.
    ''' </summary>
    Public Shared Sub GetElementWithoutLevel(ByVal doc As Document, ByVal elem As Element, ByVal IsBaseFloor As Boolean, ByVal curLevel As Autodesk.Revit.DB.Level, ByVal nextLevel As Autodesk.Revit.DB.Level, ByRef listElems As IList(Of Element), ByRef colExistWithoutLevelElems As Microsoft.VisualBasic.Collection)
        If elem.OwnerViewId Is Nothing Then
            Return
        End If
        If colExistWithoutLevelElems Is Nothing Then colExistWithoutLevelElems = New Microsoft.VisualBasic.Collection
        ' The box is taken relative to the element's owner view as found by GetElement; when no
        ' box comes back the element is ignored.
        Dim box As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
        If box Is Nothing Then
            Return
        End If
        Dim MinZ As Double = box.Min.Z
        Dim MaxZ As Double = box.Max.Z
        ' On the base floor, an element lying wholly at or under that floor is assigned to it and
        ' the method ends. Example: curLevel 0 with MaxZ -0.5 adds the element here.
        If IsBaseFloor Then
            If MaxZ <= curLevel.Elevation Then
                If RevitIntersectClass.IsListContainElem(listElems, elem) = False Then
                    listElems.Add(elem)
                    If Not colExistWithoutLevelElems.Contains(elem.Id.IntegerValue.ToString) Then
                        colExistWithoutLevelElems.Add(elem, elem.Id.IntegerValue.ToString)
                    End If
                    Return
                End If
            End If
        End If
        Dim IsFound As Boolean = False
        ' Main rule: the rounded bottom MinZ lies at or above curLevel and below nextLevel.
        ' Example with curLevel 3.5 and nextLevel 7: MinZ 3.5 is added, MinZ 7 is not.
        If Not nextLevel Is Nothing Then
            If Math.Round(MinZ, 4) >= Math.Round(curLevel.Elevation, 4) Then

                If Math.Round(MinZ, 4) < Math.Round(nextLevel.Elevation, 4) Then
                    If RevitIntersectClass.IsListContainElem(listElems, elem) = False Then
                        listElems.Add(elem)
                        If Not colExistWithoutLevelElems.Contains(elem.Id.IntegerValue.ToString) Then
                            colExistWithoutLevelElems.Add(elem, elem.Id.IntegerValue.ToString)
                        End If
                        IsFound = True

                    End If

                End If
            End If

        Else
            ' With no next floor, any element starting at or above curLevel belongs to it.
            If curLevel.Elevation <= MinZ Then
                If RevitIntersectClass.IsListContainElem(listElems, elem) = False Then
                    listElems.Add(elem)
                    If Not colExistWithoutLevelElems.Contains(elem.Id.IntegerValue.ToString) Then
                        colExistWithoutLevelElems.Add(elem, elem.Id.IntegerValue.ToString)
                    End If
                    IsFound = True

                End If
            End If

        End If
        ' Second chance for an element not placed above: if its rounded top MaxZ lies in
        ' [curLevel, nextLevel), it is assigned here even though its bottom is lower. Example:
        ' curLevel 3.5, nextLevel 7, MinZ 2 and MaxZ 5 add the element to this floor.
        If IsFound = False Then
            If Not colExistWithoutLevelElems Is Nothing AndAlso Not nextLevel Is Nothing Then
                If Math.Round(MinZ, 4) < Math.Round(nextLevel.Elevation, 4) AndAlso Math.Round(MinZ, 4) >= Math.Round(curLevel.Elevation, 4) Then
                    If RevitIntersectClass.IsListContainElem(listElems, elem) = False Then
                        If Not colExistWithoutLevelElems.Contains(elem.Id.IntegerValue.ToString) Then
                            listElems.Add(elem)
                            colExistWithoutLevelElems.Add(elem, elem.Id.IntegerValue.ToString)
                        End If
                    End If
                ElseIf Math.Round(MaxZ, 4) < Math.Round(nextLevel.Elevation, 4) AndAlso Math.Round(MaxZ, 4) >= Math.Round(curLevel.Elevation, 4) Then
                    If RevitIntersectClass.IsListContainElem(listElems, elem) = False Then
                        If Not colExistWithoutLevelElems.Contains(elem.Id.IntegerValue.ToString) Then
                            listElems.Add(elem)
                            colExistWithoutLevelElems.Add(elem, elem.Id.IntegerValue.ToString)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    '建筑标高是平行梁柱墙等所在的标高
    Public Shared Function GetElemenetElevation(ByVal doc As Document, ByVal elem As Element, ByVal listProjectLevel As List(Of Element), Optional ByVal listFloorLv As List(Of Level) = Nothing) As Element
        ' Finds the project floor for elem and returns it as an Element, or Nothing when there are
        ' no floors or no rule matches. When listFloorLv is not supplied, it is built with the
        ' non-caching overload of GetProjectFloorLevel.
        Dim colBetweenFloorLevel As Microsoft.VisualBasic.Collection = Nothing
        If listFloorLv Is Nothing Then
            listFloorLv = RevitFloorClass.GetProjectFloorLevel(doc, listProjectLevel, colBetweenFloorLevel)
        End If
        If listFloorLv Is Nothing OrElse listFloorLv.Count = 0 Then
            Return Nothing
        End If
        Dim elemLv As Element = RevitFloorClass.GetElemLevel(doc, elem, listProjectLevel)
        Dim floorLv As Element = Nothing
        ' With no resolvable level, a hosted family instance takes its host's floor. That is the
        ' host itself when it is a Level, otherwise the host's floor from GetElemFloorLevel.
        If elemLv Is Nothing OrElse elemLv.Id.IntegerValue = -1 Then
            If TypeOf elem Is FamilyInstance Then
                Dim hostElem As Element = CType(elem, FamilyInstance).Host
                If Not hostElem Is Nothing Then
                    If TypeOf hostElem Is Level Then
                        floorLv = hostElem
                    Else
                        floorLv = RevitFloorClass.GetElemFloorLevel(doc, hostElem, listProjectLevel)
                    End If
                End If
            End If
            ' Still no floor, so the bounding box decides. Floors are tried from the bottom, the
            ' first flagged as base and the last paired with itself, and the first floor that
            ' claims the element wins.
            If floorLv Is Nothing OrElse floorLv.Id.IntegerValue = -1 Then
                For i As Integer = 0 To listFloorLv.Count - 1
                    Dim IsBaseFloor As Boolean = False
                    If i = 0 Then IsBaseFloor = True
                    Dim curLevel As Element = listFloorLv(i)
                    Dim nextLevel As Element = Nothing
                    If Not i + 1 > listFloorLv.Count - 1 Then
                        nextLevel = listFloorLv(i + 1)
                    Else
                        nextLevel = listFloorLv(i)
                    End If
                    floorLv = RevitFloorClass.GetWithoutLevelParameterElementLevel(doc, elem, IsBaseFloor, curLevel, nextLevel)
                    If Not floorLv Is Nothing Then Exit For
                Next
            End If
        Else
            ' A level that carries a floor number is already a floor and is returned as it is.
            If RevitFloorClass.IsFloorLevel(doc, elemLv) = True Then
                floorLv = elemLv
            Else
                For i As Integer = 0 To listFloorLv.Count - 1
                    Dim curLevel As Level = listFloorLv(i)
                    Dim nextLevel As Level = Nothing
                    If Not i + 1 > listFloorLv.Count - 1 Then
                        nextLevel = listFloorLv(i + 1)
                    Else
                        nextLevel = listFloorLv(i)
                    End If
                    ' An ordinary level maps to the floor whose open interval holds it, and a
                    ' level below the first floor maps to the first floor. Example with floors 0,
                    ' 3.5 and 7: a level at 5 gives 3.5, and one at -1 gives 0.
                    If RevitFloorClass.IsBetweenTwoLevels(elemLv, curLevel, nextLevel) OrElse (CType(elemLv, Level).Elevation < listFloorLv(0).Elevation AndAlso curLevel.Elevation = listFloorLv(0).Elevation) Then
                        floorLv = curLevel
                        Exit For
                    End If
                Next

                ' Levels not strictly between two floors go to the ends, with Module1.Precision
                ' allowed either way. At or below the first floor gives the first; at or above the
                ' last gives the last. Example: a level at 9 gives 7, while an ordinary level
                ' exactly at 3.5 matches no rule and leaves the result Nothing.
                If floorLv Is Nothing Then

                    If CType(elemLv, Level).Elevation <= listFloorLv(0).Elevation OrElse Math.Abs(CType(elemLv, Level).Elevation - listFloorLv(0).Elevation) < Module1.Precision Then
                        floorLv = listFloorLv(0)
                    ElseIf CType(elemLv, Level).Elevation >= listFloorLv(listFloorLv.Count - 1).Elevation OrElse Math.Abs(CType(elemLv, Level).Elevation - listFloorLv(listFloorLv.Count - 1).Elevation) < Module1.Precision Then
                        floorLv = listFloorLv(listFloorLv.Count - 1)
                    End If
                End If


            End If
        End If

        Return floorLv
    End Function
    ''' <summary>
    ''' Returns the Level an element is placed on: its LevelId when valid, otherwise a base-level
    ''' parameter chosen by the element's kind. Family instances are sorted by category id, and a
    ''' general parameter is tried when the category yields none. Walls, floors, ceilings, footprint
    ''' roofs, railings and groups each read their own base-level parameter. A wall foundation takes
    ''' the first floor built from listLevel. Other elements read a parameter only for ramps and
    ''' stairs, and a missing parameter returns Nothing.
    ''' </summary>
    Public Shared Function GetElemLevel(ByVal doc As Document, ByVal elem As Element, ByVal listLevel As List(Of Element)) As Level
        ' -1 is the integer value of an invalid element id, so this branch handles elements
        ' without a direct level.
        If elem.LevelId.IntegerValue = -1 Then

            Dim pa As Autodesk.Revit.DB.Parameter = Nothing

            If TypeOf elem Is FamilyInstance Then
                If elem.Category Is Nothing Then
                    Return Nothing
                End If
                ' Column categories are matched both by enum and by raw id; the raw parameter ids
                ' are cast to BuiltInParameter as they stand.
                Select Case elem.Category.Id.IntegerValue
                    Case Autodesk.Revit.DB.BuiltInCategory.OST_StructuralColumns, Autodesk.Revit.DB.BuiltInCategory.OST_Columns
                        pa = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                    Case -2001300, -2001330 '柱子
                        pa = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_StructuralFraming
                        pa = elem.Parameter(CType(-1001383, BuiltInParameter))
                    Case BuiltInCategory.OST_GenericModel
                        pa = elem.Parameter(CType(-1002062, BuiltInParameter))
                    Case -2000181
                        pa = elem.Parameter(CType(-1012801, BuiltInParameter))
                End Select
                If pa Is Nothing Then pa = elem.Parameter(CType(-1001352, BuiltInParameter))
            ElseIf TypeOf elem Is Wall Then
                pa = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
            ElseIf TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling Then
                pa = elem.Parameter(BuiltInParameter.LEVEL_PARAM)
            ElseIf TypeOf elem Is FootPrintRoof Then
                pa = elem.Parameter(BuiltInParameter.ROOF_BASE_LEVEL_PARAM)
            ElseIf TypeOf elem Is Railing Then
                pa = elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_LEVEL_PARAM)
            ElseIf TypeOf elem Is Group Then
                pa = elem.Parameter(BuiltInParameter.GROUP_LEVEL)
            ElseIf RevitVersionClass.IsWallFoundation(elem) Then
                Dim faceFloors As List(Of Autodesk.Revit.DB.Level) = RevitFloorClass.GetFloorLevels(doc, listLevel)
                If faceFloors.Count > 0 Then
                    Return faceFloors(0)
                End If
            Else

                If elem.Category Is Nothing Then Return Nothing

                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Ramps, BuiltInCategory.OST_Stairs
                        pa = elem.Parameter(CType(-1007200, BuiltInParameter))
                End Select
            End If

            If pa Is Nothing Then Return Nothing
            ' The parameter's element id is resolved and cast to Level, so the parameter is
            ' expected to refer to a level.
            Dim lv As Level = CType(doc.GetElement(pa.AsElementId), Level)
            Return lv

        Else

            Return CType(doc.GetElement(elem.LevelId), Level)

        End If

    End Function

    ''' <summary>
    ''' Same level resolution without a level list. A Nothing element returns Nothing, and a wall
    ''' foundation takes the first floor of the cached document-wide GetFloorLevels.
    ''' </summary>
    Public Shared Function GetElemLevel(ByVal doc As Document, ByVal elem As Element) As Level
        If elem Is Nothing Then Return Nothing
        If elem.LevelId.IntegerValue = -1 Then
            Dim pa As Autodesk.Revit.DB.Parameter = Nothing

            If TypeOf elem Is FamilyInstance Then
                Select Case elem.Category.Id.IntegerValue
                    Case Autodesk.Revit.DB.BuiltInCategory.OST_StructuralColumns, Autodesk.Revit.DB.BuiltInCategory.OST_Columns
                        pa = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                    Case -2001300, -2001330 '柱子
                        pa = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                    Case BuiltInCategory.OST_StructuralFraming
                        pa = elem.Parameter(CType(-1001383, BuiltInParameter))
                    Case BuiltInCategory.OST_GenericModel
                        pa = elem.Parameter(CType(-1002062, BuiltInParameter))
                    Case -2000181
                        pa = elem.Parameter(CType(-1012801, BuiltInParameter))
                End Select
                If pa Is Nothing Then pa = elem.Parameter(CType(-1001352, BuiltInParameter))
            ElseIf TypeOf elem Is Wall Then
                pa = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
            ElseIf TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling Then
                pa = elem.Parameter(BuiltInParameter.LEVEL_PARAM)
            ElseIf TypeOf elem Is FootPrintRoof Then
                pa = elem.Parameter(BuiltInParameter.ROOF_BASE_LEVEL_PARAM)
            ElseIf TypeOf elem Is Railing Then
                pa = elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_LEVEL_PARAM)
            ElseIf TypeOf elem Is Group Then
                pa = elem.Parameter(BuiltInParameter.GROUP_LEVEL)
            ElseIf RevitVersionClass.IsWallFoundation(elem) Then
                Dim faceFloors As List(Of Autodesk.Revit.DB.Level) = RevitFloorClass.GetFloorLevels(doc)
                If faceFloors.Count > 0 Then
                    Return faceFloors(0)
                End If

            Else
                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Ramps, BuiltInCategory.OST_Stairs
                        pa = elem.Parameter(CType(-1007200, BuiltInParameter))
                End Select

            End If
            If pa Is Nothing Then Return Nothing
            Dim lv As Level = CType(doc.GetElement(pa.AsElementId), Level)
            Return lv
        Else

            Return CType(doc.GetElement(elem.LevelId), Level)

        End If
    End Function
    '得到工程定义的楼层集合
    Public Shared Function GetProjectFloorLevel(ByVal doc As Document, ByVal listLevels As List(Of Element), ByRef colBetweenFloorLevel As Microsoft.VisualBasic.Collection) As List(Of Level)
        '工程楼层标高
        Dim m_PrjLevels As List(Of Level) = New List(Of Level)
        '工程标高的梁柱板构件集合
        colBetweenFloorLevel = New Microsoft.VisualBasic.Collection

        ' The local m_PrjLevels shadows the shared field, so this overload never reads or writes
        ' the cache. Each call rescans and returns a new list. colBetweenFloorLevel is replaced
        ' with a new collection even when there are no floors.
        Dim floors As List(Of FloorDefinition) = Nothing
        floors = RevitDBOClass.GetRevitFloor(doc, listLevels)
        If Not floors Is Nothing AndAlso floors.Count > 0 Then
            For i As Integer = 0 To floors.Count - 1
                m_PrjLevels.Add(doc.GetElement(floors(i).mElementId))
            Next
        End If
        ''得到非楼层定义的标高
        Dim ListAllLevels As List(Of Level) = GetNonFloorNumLevels(doc, listLevels)
        ' The grouping mirrors the caching overloads. Ordinary levels strictly between a floor and
        ' the next go to that floor, and levels below the first floor go to the first. The top
        ' floor, paired with itself, receives only those lower levels, and only when it is also
        ' the first floor.
        For i As Integer = 0 To m_PrjLevels.Count - 1
            Dim prjLevel As Level = m_PrjLevels(i)
            Dim prjLevel1 As Level = Nothing
            If Not i + 1 > m_PrjLevels.Count - 1 Then
                prjLevel1 = m_PrjLevels(i + 1)
            Else
                prjLevel1 = m_PrjLevels(i)
            End If
            If Not ListAllLevels Is Nothing AndAlso ListAllLevels.Count > 0 Then
                Dim colBetweenLevels As New Microsoft.VisualBasic.Collection
                For Each oneLevel As Level In ListAllLevels
                    If RevitFloorClass.IsBetweenTwoLevels(oneLevel, prjLevel, prjLevel1) Then
                        colBetweenLevels.Add(oneLevel)
                    Else
                        If oneLevel.Elevation < m_PrjLevels(0).Elevation Then
                            If prjLevel.Elevation = m_PrjLevels(0).Elevation Then
                                colBetweenLevels.Add(oneLevel)
                            End If
                        End If
                    End If
                Next
                ' Groups are keyed by the floor id as text; a floor listed twice keeps its first
                ' group.
                If Not colBetweenFloorLevel.Contains(CStr(prjLevel.Id.IntegerValue)) Then
                    colBetweenFloorLevel.Add(colBetweenLevels, CStr(prjLevel.Id.IntegerValue))
                End If
            End If
        Next
        Return m_PrjLevels
    End Function
    ''' <summary>
    ''' True when the element has a non-empty floor-number property; unlike IsExistFloor, the value
    ''' need not be numeric.
    ''' </summary>
    Public Shared Function IsFloorLevel(ByVal doc As Document, ByVal lv As Element) As Boolean
        If lv Is Nothing Then Return False
        Dim level As Element = lv
        Dim propValue As String = RevitDBOClass.GetPropertyValue(level, "楼层编号", doc)
        If propValue Is Nothing OrElse propValue = "" Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns curLevel when elem's bounding box places it on the floor from curLevel to nextLevel,
    ''' and Nothing otherwise. It applies the same box rules as GetElementWithoutLevel but only
    ''' answers, collecting nothing.
    ''' </summary>
    Public Shared Function GetWithoutLevelParameterElementLevel(ByVal doc As Document, ByVal elem As Element, ByVal IsBaseFloor As Boolean, ByVal curLevel As Autodesk.Revit.DB.Level, ByVal nextLevel As Autodesk.Revit.DB.Level) As Element
        If elem.OwnerViewId Is Nothing Then
            Return Nothing
        End If
        Dim box As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
        If box Is Nothing Then
            Return Nothing
        End If
        Dim MinZ As Double = box.Min.Z
        Dim MaxZ As Double = box.Max.Z
        ' On the base floor, an element whose top is at or under curLevel is claimed by it.
        If IsBaseFloor Then
            If MaxZ <= curLevel.Elevation Then

                Return curLevel

            End If
        End If
        If Not nextLevel Is Nothing Then
            ' Bounds within 0.001 of each other, as when GetElemenetElevation passes the top floor
            ' as its own next level, leave the top open: any element starting at or above curLevel
            ' is claimed.
            If Math.Abs(curLevel.Elevation - nextLevel.Elevation) < 0.001 Then '底部标高
                If curLevel.Elevation <= MinZ Then

                    Return curLevel

                End If
            Else
                ' Otherwise the rounded bottom must lie in [curLevel, nextLevel). Example:
                ' curLevel 3.5 and nextLevel 7 with MinZ 6.9 return 3.5; MinZ 7 does not.
                If Math.Round(MinZ, 4) >= Math.Round(curLevel.Elevation, 4) Then

                    If Math.Round(MinZ, 4) < Math.Round(nextLevel.Elevation, 4) Then
                        Return curLevel
                    End If
                End If
            End If
        Else
            If curLevel.Elevation <= MinZ Then
                Return curLevel
            End If
        End If
        If Not nextLevel Is Nothing Then
            If Math.Abs(curLevel.Elevation - nextLevel.Elevation) < 0.001 Then '底部标高
                If curLevel.Elevation <= MinZ Then
                    Return curLevel

                End If
            Else
                If Math.Round(MinZ, 4) < Math.Round(nextLevel.Elevation, 4) AndAlso Math.Round(MinZ, 4) >= Math.Round(curLevel.Elevation, 4) Then
                    Return curLevel
                End If
                ' Last test: a rounded top in [curLevel, nextLevel) also claims the element, so
                ' one rising into this floor from below belongs to it. Example: MinZ 2 and MaxZ 5
                ' with bounds 3.5 and 7 return 3.5. In GetElemenetElevation, which tries floors
                ' from the bottom, the floor holding MinZ answers first.
                If Math.Round(MaxZ, 4) < Math.Round(nextLevel.Elevation, 4) AndAlso Math.Round(MaxZ, 4) >= Math.Round(curLevel.Elevation, 4) Then
                    Return curLevel
                End If
            End If
        End If
        Return Nothing
    End Function
    '得到楼层标高
    Public Shared Function GetElemFloorLevel(ByVal doc As Document, ByVal elem As Element, ByVal listAllLevels As List(Of Element)) As Autodesk.Revit.DB.Level
        ' Maps an element to a floor among the caller's levels. When a level resolves, it is
        ' snapped with the level lookup. When none does, a point on the element's geometry is
        ' snapped by its elevation.
        If elem Is Nothing Then Return Nothing
        Dim revitLevel As Level = GetElemLevel(doc, elem)
        ' Doors and windows are cast to FamilyInstance, and the host's level replaces the one
        ' found for the element itself.
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
            Dim hostElem As Element = CType(elem, FamilyInstance).Host
            revitLevel = GetElemLevel(doc, hostElem)
        End If
        If Not revitLevel Is Nothing Then
            Dim prjBuildingLevel As Autodesk.Revit.DB.Level = Nothing
            prjBuildingLevel = GetFloorLevel(doc, revitLevel, listAllLevels)
            If prjBuildingLevel Is Nothing Then
                Return Nothing
            End If

            If prjBuildingLevel Is Nothing Then
                Return Nothing
            Else
                Return prjBuildingLevel
            End If

        Else
            ' Without a level, the point at parameter (0.5, 0.5) on the first bottom face supplies
            ' the elevation. With no bottom faces, the model box minimum offset by its transform
            ' origin is used instead.
            Dim listFaces As List(Of PlanarFace) = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, elem)
            If listFaces Is Nothing Then Return Nothing
            Dim p0 As XYZ = XYZ.Zero
            If listFaces.Count > 0 Then
                Dim fa0 As PlanarFace = listFaces(0)
                p0 = fa0.Evaluate(New UV(0.5, 0.5))
            Else

                Dim bbox As BoundingBoxXYZ = elem.BoundingBox(Nothing)
                If bbox Is Nothing Then Return Nothing
                p0 = bbox.Min + bbox.Transform.Origin
            End If
            Dim level As Autodesk.Revit.DB.Level = GetFloorLevel(doc, p0.Z, listAllLevels)
            Return level
        End If
    End Function

    ''' <summary>
    ''' Document-wide version with an extra rule for beam-like elements. The rule applies when the
    ''' component-type property names a class in RevitDBOClass.m_BeamClassNames or one of two
    ''' literal values, and the element's own level is the floor it maps to. The floor below is then
    ''' returned instead. Example: a beam on floor level 3.5 among floors 0, 3.5 and 7 returns 0. On
    ''' the first floor it stays put, since GetLastFloorLevel returns that floor unchanged.
    ''' </summary>
    Public Shared Function GetElemFloorLevel(ByVal doc As Document, ByVal elem As Element) As Autodesk.Revit.DB.Level
        Dim revitLevel As Level = GetElemLevel(doc, elem)
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
            Dim hostElem As Element = CType(elem, FamilyInstance).Host
            revitLevel = GetElemLevel(doc, hostElem)
        End If
        If Not revitLevel Is Nothing Then
            Dim prjBuildingLevel As Autodesk.Revit.DB.Level = Nothing
            prjBuildingLevel = GetFloorLevel(doc, revitLevel)
            If prjBuildingLevel Is Nothing Then
                Return Nothing
            End If
            Dim propValue As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
            If RevitDBOClass.m_BeamClassNames.Contains(propValue) OrElse propValue = "现浇板" OrElse propValue = "柱帽" Then
                If prjBuildingLevel.Id.IntegerValue = revitLevel.Id.IntegerValue Then
                    Dim lastLevel As Level = GetLastFloorLevel(doc, prjBuildingLevel)
                    If Not lastLevel Is Nothing Then
                        prjBuildingLevel = lastLevel
                    End If

                End If
            End If
            If prjBuildingLevel Is Nothing Then
                Return Nothing
            Else
                Return prjBuildingLevel
            End If

        Else
            Dim listFaces As List(Of PlanarFace) = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, elem)
            If listFaces Is Nothing Then Return Nothing
            Dim p0 As XYZ = XYZ.Zero
            If listFaces.Count > 0 Then
                Dim fa0 As PlanarFace = listFaces(0)
                p0 = fa0.Evaluate(New UV(0.5, 0.5))
            Else
                ' When there is no box, p0 stays at the origin, so the element is snapped as if it
                ' sat at elevation 0.
                If Not elem.BoundingBox(Nothing) Is Nothing Then
                    p0 = elem.BoundingBox(Nothing).Min + elem.BoundingBox(Nothing).Transform.Origin
                End If
            End If

            Dim level As Autodesk.Revit.DB.Level = GetFloorLevel(doc, p0.Z)
            Return level
        End If
    End Function
    ''' <summary>
    ''' Variant against a caller floor list. Here the beam-like rule moves to the floor below
    ''' whenever the type matches, without comparing the floor to the element's own level. The level
    ''' lookup prunes the passed list in place before GetLastFloorLevel reads it.
    ''' </summary>
    Public Shared Function GetElemFloorLevel(ByVal doc As Document, ByVal elem As Element, ByVal FloorLevels As List(Of Level)) As Autodesk.Revit.DB.Level

        Dim revitLevel As Level = GetElemLevel(doc, elem)
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
            Dim hostElem As Element = CType(elem, FamilyInstance).Host
            revitLevel = GetElemLevel(doc, hostElem)
        End If
        If Not revitLevel Is Nothing Then
            Dim prjBuildingLevel As Autodesk.Revit.DB.Level = Nothing

            If prjBuildingLevel Is Nothing Then
                prjBuildingLevel = GetFloorLevel(doc, revitLevel, FloorLevels)

                If prjBuildingLevel Is Nothing Then
                    Return Nothing
                End If
                Dim propValue As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                If RevitDBOClass.m_BeamClassNames.Contains(propValue) OrElse propValue = "现浇板" OrElse propValue = "柱帽" Then
                    Dim lastLevel As Level = GetLastFloorLevel(doc, prjBuildingLevel, FloorLevels)
                    If Not lastLevel Is Nothing Then
                        prjBuildingLevel = lastLevel
                    End If
                End If
            End If

            Return prjBuildingLevel

        Else
            Dim listFaces As List(Of PlanarFace) = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, elem)
            If listFaces Is Nothing Then Return Nothing
            Dim p0 As XYZ = XYZ.Zero
            If listFaces.Count > 0 Then
                Dim fa0 As PlanarFace = listFaces(0)
                p0 = fa0.Evaluate(New UV(0.5, 0.5))
            Else
                Dim box As BoundingBoxXYZ = elem.BoundingBox(Nothing)
                If box Is Nothing Then Return Nothing
                p0 = box.Min + box.Transform.Origin
            End If
            Dim level As Autodesk.Revit.DB.Level = GetFloorLevel(doc, p0.Z, FloorLevels)
            Return level
        End If
    End Function
    ''' <summary>
    ''' True as soon as any level has a numeric floor-number value, read through GetProperValue; an
    ''' empty or Nothing list gives False.
    ''' </summary>
    Public Shared Function IsExistFloor(ByVal doc As Document, ByVal listLevels As List(Of Element)) As Boolean
        If listLevels Is Nothing OrElse listLevels.Count = 0 Then Return False
        Dim propValue As String = ""
        For Each lv As Element In listLevels
            propValue = RevitDBOClass.GetProperValue(lv, doc, "楼层编号")
            If Not propValue Is Nothing AndAlso propValue.Length > 0 Then
                If IsNumeric(propValue) = True Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    '得到模型图元所在的楼层，建筑标高不同的楼层
    Public Shared Function GetElemFloor(ByVal doc As Document, ByVal elem As Element) As Autodesk.Revit.DB.Level
        '图元所在的标高
        Dim revitLevel As Level = GetElemLevel(doc, elem)
        ' Resolves a floor only for elements whose own or host level is missing, by snapping their
        ' geometry elevation against the document floors; when a level does resolve, the method
        ' returns Nothing. Doors and windows take their host's level as in the other element
        ' methods.
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
            Dim hostElem As Element = CType(elem, FamilyInstance).Host
            revitLevel = GetElemLevel(doc, hostElem)
        End If
        If revitLevel Is Nothing Then
            Dim listFaces As List(Of PlanarFace) = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, elem)
            If listFaces Is Nothing Then Return Nothing
            Dim p0 As XYZ = XYZ.Zero
            If listFaces.Count > 0 Then
                Dim fa0 As PlanarFace = listFaces(0)
                p0 = fa0.Evaluate(New UV(0.5, 0.5))
            Else
                If Not elem.BoundingBox(Nothing) Is Nothing Then
                    p0 = elem.BoundingBox(Nothing).Min + elem.BoundingBox(Nothing).Transform.Origin
                End If
            End If
            Dim level As Level = GetFloorLevel(doc, p0.Z)
            Return level
        End If
        Return Nothing
    End Function

End Class
