' Finds Revit groups, and walls, that belong to a given level by locating the floor plan view
' whose generating level matches it and then collecting elements visible in that view. The
' point-based lookups keep groups whose bounding box contains a point, and the storage-based
' lookups keep elements carrying an extensible storage entity of a given schema GUID. Some lookups
' turn on reveal-hidden mode inside a sub-transaction and roll it back, so hidden groups are
' collected while the view is left unchanged. Each lookup uses only the first matching plan view
' and returns Nothing when no plan view matches the level.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.ExtensibleStorage

Public Class BaseGroup
    ''' <summary>
    ''' Class-name lists grouped by element kind: columns, walls, railings, beams, openings, base
    ''' items, decoration and GJSYT items.
    ''' </summary>
    Private m_ColumnClassNames() As String = {"ConstructColumn", "ArchitectColumn", "StructuralFraming", "StructuralColumn"}
    Private m_WallClassNames() As String = {"ConstructWall", "ConstructThinWall", "ArchitectWall", "ArchitectThinWall", "StructuralWallHoutai", "StructuralWall", "StructuralThinWall"}
    Private m_TwallClassNames() As String = {"ArchitectWall", "ArchitectThinWall"}
    Private m_RailingClassNames() As String = {"HandrailInside", "HandrailCurve"}
    Private m_BeamClassNames() As String = {"StructuralFraming", "StructuralColumn", "StructuralFramingXT", "StructuralColumnXT", "StructuralWall", "StructuralCurveBeam"}
    Private m_BeamClassNames2() As String = {"SteelColumn", "StructuralFramingXT", "SteelColumnXT", "SteelFraming"}

    Private m_OpeningClassNames() As String = {"ConstructHole", "ConstructDoor", "ConstructWindow", "ArchitectDoor", "ArchitectWindow", "StructuralOpening"}
    Private m_BaseClassNames() As String = {"SV_PIPE", "SV_TRAY", "SV_SOLIDTRAY", "SV_PIPE_ARRAY", "SV_BRIDGE_LADDER", "SV_MODEL", "SV_SOLIDPIPE"}
    Private m_OtherClassNames() As String = {"LightFixture", "MechanicalEquipment", "ElectricalEquipment", "Room", "GERoomSeparation", "PipingEquipment", "ElectricalFixtures", "FabricationPart"}

    Private m_DecorateClassNames() As String = {"AcousticCeiling", "CovelBase", "Stair", "WallBase", "Floor", "RoofFlat", "RoofSlope", "Ceiling", "Group", "Stairs", "Railing", "Ceiling", "FloorEntityHistory", "CurtainWallPanel", "ConstructRailing", "", ""}
    Private m_BaseOtherClassNames() As String = {"SV_GENERICMODEL", "SV_PIPE_ACCE", "SV_TRAY_ACCE"}
    Private m_GJSYTClassNames() As String = {"SV_GJSYT_QT", "SV_GJSYT_DJJ", "SV_GJSYT_CXDHG", "SV_GJSYT_QXGJ", "SV_GJSYT_Beam", "SV_GJSYT_ZQXD", "SV_GJSYT_ZZCUT", "SV_GJSYT_WZCUT", "SV_GJSYT_LORVEVIA", "SV_GJSYT_DOOR", "SV_GJSYT_WINDOW"}

    ''' <summary>
    ''' Shared version that any caller can use without an instance; it matches the level by
    ''' ElementId rather than by a Level object.
    ''' </summary>
    Public Shared Function GetGroup(ByVal doc As Document, ByVal levelid As Autodesk.Revit.DB.ElementId, ByVal pt As XYZ, ByVal tolerance As Double, ByVal ClassName As String) As List(Of Group)

        Dim floorPlanViews As List(Of ViewPlan) = CPTCalc.Viewer.GetFloorViews(doc)
        Dim groupView As ViewPlan = Nothing
        For Each fp As ViewPlan In floorPlanViews

            If fp.GenLevel.Id = levelid Then
                groupView = fp
                ' Keeps elements whose bounding box contains pt, with tolerance in internal feet
                ' widening the box. For example, with pt at x=10 and tolerance 0.5, a group whose
                ' box starts at x=10.3 still passes.
                Dim bbFilter As BoundingBoxContainsPointFilter = New BoundingBoxContainsPointFilter(pt, tolerance)

                ' A SubTransaction can only start inside an already open Transaction, so callers
                ' must have one running on doc.
                Dim tempTrans As SubTransaction = New SubTransaction(doc)
                tempTrans.Start()
                ' Reveal-hidden mode lets the view-scoped collector also return groups that are
                ' hidden in this view.
                groupView.EnableRevealHiddenMode()

                Dim groups = New FilteredElementCollector(doc, groupView.Id). _
                    OfClass(GetType(Group)). _
                    WherePasses(bbFilter).ToElements()

                ' Rolling back undoes the reveal-hidden change; the collected elements are already
                ' materialised by ToElements, so they stay valid.
                tempTrans.RollBack()
                Return groups.Cast(Of Group)().ToList()
            End If

        Next
        ' Nothing, not an empty list, means no plan view was generated from this level; an empty
        ' list means the view exists but holds no match.
        Return Nothing

    End Function


    ''' <summary>
    ''' 根据组的ExtensibleStorageID来查找的方法
    ''' </summary>
    ''' <param name="ExtensibleStorageID">一般传asm.GetType().GUID</param>
    Public Function GetGroupByGuid(ByVal doc As Document, ByVal levelID As Autodesk.Revit.DB.ElementId, ByVal ExtensibleStorageID As Guid) As List(Of Element)
        Dim floorPlanViews As List(Of ViewPlan) = CPTCalc.Viewer.GetFloorViews(doc)
        Dim groupView As ViewPlan = Nothing
        For Each fp As ViewPlan In floorPlanViews

            If fp.GenLevel.Id = levelID Then
                groupView = fp
                ' Passes only elements that carry an entity of the schema identified by this GUID.
                Dim groupFilter As ExtensibleStorageFilter = New ExtensibleStorageFilter(ExtensibleStorageID)
                Dim groups = New FilteredElementCollector(doc, groupView.Id).
                        OfClass(GetType(Group)).
                         WherePasses(groupFilter).ToElements()
                ' The results are copied into a List(Of Element) so callers get a mutable list; if
                ' nothing matches, the list is empty.
                Dim list As New List(Of Element)
                If groups IsNot Nothing Then
                    For Each item In groups
                        list.Add(item)
                    Next
                End If

                Return list
            End If

        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' 获取楼层所有组
    ''' </summary>
    Public Function GetGroup(ByVal doc As Document, ByVal level As Level, ByVal ClassName As String) As List(Of Group)

        Dim floorPlanViews As List(Of ViewPlan) = CPTCalc.Viewer.GetFloorViews(doc)
        Dim groupView As ViewPlan = Nothing
        For Each fp As ViewPlan In floorPlanViews

            ' Plan views with no generating level are skipped so that reading GenLevel.Id cannot
            ' fail on them.
            If Nothing Is fp.GenLevel Then
            ElseIf fp.GenLevel.Id = level.Id Then
                groupView = fp

                Dim tempTrans As SubTransaction = New SubTransaction(doc)
                tempTrans.Start()
                groupView.EnableRevealHiddenMode()

                ' No spatial filter here: every group in the level's plan view is returned,
                ' including hidden ones.
                Dim groups = New FilteredElementCollector(doc, groupView.Id). _
                    OfClass(GetType(Group)). _
                    ToElements()

                tempTrans.RollBack()
                Return groups.Cast(Of Group)().ToList()
            End If

        Next
        Return Nothing

    End Function


    ''' <summary>
    ''' 获取楼层中包含指定点的组
    ''' </summary>
    Public Function GetGroup(ByVal doc As Document, ByVal level As Level, ByVal pt As XYZ, ByVal tolerance As Double, ByVal ClassName As String) As List(Of Group)

        Dim floorPlanViews As List(Of ViewPlan) = CPTCalc.Viewer.GetFloorViews(doc)
        Dim groupView As ViewPlan = Nothing
        For Each fp As ViewPlan In floorPlanViews

            If fp.GenLevel.Id = level.Id Then
                groupView = fp
                ' Same containment rule as the shared overload: the point is tested against each
                ' group's bounding box widened by tolerance.
                Dim bbFilter As BoundingBoxContainsPointFilter = New BoundingBoxContainsPointFilter(pt, tolerance)

                Dim tempTrans As SubTransaction = New SubTransaction(doc)
                tempTrans.Start()
                groupView.EnableRevealHiddenMode()

                Dim groups = New FilteredElementCollector(doc, groupView.Id). _
                    OfClass(GetType(Group)). _
                    WherePasses(bbFilter).ToElements()

                tempTrans.RollBack()
                Return groups.Cast(Of Group)().ToList()
            End If

        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' 根据墙的ExtensibleStorageID来查找的方法
    ''' </summary>
    ''' <param name="ExtensibleStorageID">一般传asm.GetType().GUID</param>
    Public Function GetDecorateByGuid(ByVal doc As Document, ByVal levelID As Autodesk.Revit.DB.ElementId, ByVal ExtensibleStorageID As Guid) As List(Of Element)
        Dim floorPlanViews As List(Of ViewPlan) = CPTCalc.Viewer.GetFloorViews(doc)
        Dim groupView As ViewPlan = Nothing
        For Each fp As ViewPlan In floorPlanViews

            If fp.GenLevel.Id = levelID Then
                groupView = fp
                Dim groupFilter As ExtensibleStorageFilter = New ExtensibleStorageFilter(ExtensibleStorageID)
                ' Same storage lookup as GetGroupByGuid, but it collects Wall elements instead of
                ' groups.
                Dim points = New FilteredElementCollector(doc, groupView.Id).
                        OfClass(GetType(Autodesk.Revit.DB.Wall)).
                         WherePasses(groupFilter).ToElements()
                Dim list As New List(Of Element)
                If points IsNot Nothing Then
                    For Each item In points
                        list.Add(item)
                    Next
                End If

                Return list
            End If

        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Gives the type id of a group's first member, not the id of the GroupType itself.
    ''' </summary>
    Public Shared Function GetGroupTypeId(ByVal doc As Document, ByVal elem As Element) As Autodesk.Revit.DB.ElementId
        If TypeOf elem Is Autodesk.Revit.DB.Group Then
            Dim membersId As IList(Of Autodesk.Revit.DB.ElementId) = CType(elem, Autodesk.Revit.DB.Group).GetMemberIds
            For Each eid As Autodesk.Revit.DB.ElementId In membersId
                Dim elemTypeId As Autodesk.Revit.DB.ElementId = doc.GetElement(eid).GetTypeId()
                ' Returns on the first member, so only that member's type is reported. For
                ' example, a group with members [A, B] yields A's type id.
                Return elemTypeId
            Next
        End If
        ' Reached for elements that are not groups and for groups with no members.
        Return Nothing
    End Function

End Class
