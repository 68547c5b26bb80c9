' Narrows a caller-supplied list of element ids down to fixed groups of Revit categories, and
' collects door, window and element-type id lists from a whole document. Each get…Data function
' builds one ElementCategoryFilter per category and ORs them into a single LogicalOrFilter. It
' then runs that filter on a FilteredElementCollector limited to the ids in NoDataList, so the
' result is always a subset of those ids and never other elements of the document. getAllData
' takes its category codes from the JZElem or TJElem integer collections, chosen by funName.
' GetDoor, GetWindow, GetAllOpening and GetRevitFamilyId instead scan the whole document, and
' GetAllOpening joins the results of GetDoor and GetWindow. All members are Shared and keep no
' state between calls, so they can be called in any order.
Imports Autodesk.Revit.DB
Namespace NewUserControlProjectGongJinag
''' <summary>
''' Only Shared functions live here, so callers use them through the class name without creating an
''' instance.
''' </summary>
Public Class GetRevitData
    ''' <summary>
    ''' Returns the elements of NoDataList whose category is Columns, StructuralColumns or
    ''' GenericModel. When NoDataList holds no ids it returns Nothing rather than an empty list, so
    ''' callers must test for Nothing. A Nothing NoDataList fails at the Count check.
    ''' </summary>
    Public Shared Function getColumnsData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_Columns)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_StructuralColumns)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        Dim elemfilter As ElementFilter
        ' The OR filter lets an element pass when it belongs to any one of the listed categories.
        ' For example, given ids of a structural column, a generic model and a wall, only the
        ' first two come back.
        elemfilter = New LogicalOrFilter(categoryfilters)
        ' The category filters above are built even when this branch is skipped. The guard returns
        ' Nothing for an empty id list instead of building a collector over an empty id set, which
        ' the Revit constructor does not accept.
        If NoDataList.Count <> 0 Then

            ' Passing the id list limits the collector to just those elements instead of the whole
            ' document, which keeps the scan small and the result within NoDataList.
            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            ' WherePasses narrows the collector in place and returns it, so reassigning the
            ' variable keeps the same collector with the OR filter applied.
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern as getColumnsData, matching Walls, StairsRailing and GenericModel. The local
    ''' variable names do not match the categories they hold, so go by the BuiltInCategory values
    ''' when editing.
    ''' </summary>
    Public Shared Function getWallData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_Walls)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_StairsRailing)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Keeps only Walls from NoDataList. The single category filter is still wrapped in a
    ''' LogicalOrFilter, so the result is the same as applying the Walls filter alone. Returns
    ''' Nothing for an empty id list.
    ''' </summary>
    Public Shared Function getBwData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_Walls)
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches six categories at once: Columns, StructuralColumns, Walls, StructuralFraming,
    ''' GenericModel and Floors. Any id in NoDataList belonging to one of them is returned.
    ''' </summary>
    Public Shared Function getZpsData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_Columns)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_StructuralColumns)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_Walls)
        Dim architecturalFraming = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)
        Dim foundation = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim caisson = New ElementCategoryFilter(BuiltInCategory.OST_Floors)
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        categoryfilters.Add(architecturalFraming)
        categoryfilters.Add(foundation)
        categoryfilters.Add(caisson)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches StructuralFraming and GenericModel plus two categories given only as integer codes.
    ''' Like the others, it returns Nothing for an empty NoDataList.
    ''' </summary>
    Public Shared Function getBeanData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralFraming = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        ' CType turns the integer straight into a BuiltInCategory value without checking that a
        ' named member exists, so the filter uses exactly the code written here.
        Dim structuralFram = New ElementCategoryFilter(CType(-2000123, BuiltInCategory))
        Dim structureFram = New ElementCategoryFilter(CType(-2009030, BuiltInCategory))
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralFraming)
        categoryfilters.Add(structureFraming)
        categoryfilters.Add(structuralFram)
        categoryfilters.Add(structureFram)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches Floors, GenericModel, Roofs and one category given as a raw integer code cast to
    ''' BuiltInCategory.
    ''' </summary>
    Public Shared Function getFloorData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_Floors)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_Roofs)
        Dim architecturalFraming = New ElementCategoryFilter(CType(-2001392, BuiltInCategory))
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        categoryfilters.Add(architecturalFraming)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Only the Stairs category is needed here, so the single ElementCategoryFilter is passed to
    ''' WherePasses directly with no OR wrapper. The empty-list guard still applies.
    ''' </summary>
    Public Shared Function getStairData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_Stairs)
        If NoDataList.Count <> 0 Then
            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(structuralColumn)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Keeps the Doors, Windows and GenericModel elements from NoDataList. Unlike GetDoor and
    ''' GetWindow below, it works only on the supplied ids and does not filter by class.
    ''' </summary>
    Public Shared Function getMCDData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_Doors)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_Windows)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches StructuralFoundation, GenericModel and StructuralFraming within the supplied ids.
    ''' </summary>
    Public Shared Function getBaseData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFoundation)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches StructuralFoundation, GenericModel, Columns and StructuralColumns within the
    ''' supplied ids.
    ''' </summary>
    Public Shared Function getZJData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFoundation)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_Columns)
        Dim archStructureFraming = New ElementCategoryFilter(BuiltInCategory.OST_StructuralColumns)
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        categoryfilters.Add(archStructureFraming)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The widest named set: ten categories covering foundations, generic models, both column
    ''' categories, framing, walls, stair railings, roofs, floors and masses. An element passes if
    ''' it is in any one of them.
    ''' </summary>
    Public Shared Function getCustomData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFoundation)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_Columns)
        Dim archStructureFraming = New ElementCategoryFilter(BuiltInCategory.OST_StructuralColumns)
        Dim foundation As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)

        ' Several filters here are declared as ElementFilter and others are inferred as
        ' ElementCategoryFilter. Both fit the List(Of ElementFilter), so the mix has no effect on
        ' the result.
        Dim foundations As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Walls)
        Dim foundationI = New ElementCategoryFilter(BuiltInCategory.OST_StairsRailing)
        Dim archStructureFramingI As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Roofs)
        Dim foundationj As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Floors)
        Dim foundationh As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Mass)

        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        categoryfilters.Add(archStructureFraming)
        categoryfilters.Add(foundation)

        categoryfilters.Add(foundations)
        categoryfilters.Add(foundationI)
        categoryfilters.Add(archStructureFramingI)
        categoryfilters.Add(foundationj)
        categoryfilters.Add(foundationh)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches Walls, Ceilings, Floors, StructuralFoundation and Rooms, so room elements in
    ''' NoDataList are returned alongside the building elements.
    ''' </summary>
    Public Shared Function getZSData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim structuralColumn = New ElementCategoryFilter(BuiltInCategory.OST_Walls)
        Dim structuralArChColumn = New ElementCategoryFilter(BuiltInCategory.OST_Ceilings)
        Dim structureFraming = New ElementCategoryFilter(BuiltInCategory.OST_Floors)
        Dim architecturalFraming = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFoundation)
        Dim dt = New ElementCategoryFilter(BuiltInCategory.OST_Rooms)
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(structuralColumn)
        categoryfilters.Add(structuralArChColumn)
        categoryfilters.Add(structureFraming)
        categoryfilters.Add(architecturalFraming)
        categoryfilters.Add(dt)
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the largest OR filter: nineteen category filters, several of them raw integer codes
    ''' cast to BuiltInCategory. Topography and StructuralFraming each appear in two filters.
    ''' Because the filters are ORed, a repeated category neither adds nor removes elements.
    ''' </summary>
    Public Shared Function getOtherData(doc As Document, NoDataList As List(Of ElementId)) As IList(Of Element)
        Dim otherName As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Ramps)

        Dim hide As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Lines)
        Dim index As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Topography)
        Dim cn As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
        Dim cnI As ElementFilter = New ElementCategoryFilter(CType(-2001393, BuiltInCategory))
        Dim cnJ As ElementFilter = New ElementCategoryFilter(CType(-2001390, BuiltInCategory))
        Dim cnH As ElementFilter = New ElementCategoryFilter(CType(-2001391, BuiltInCategory))
        Dim cnC As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Mass)
        Dim cnW As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Topography)

        Dim cnZ As ElementFilter = New ElementCategoryFilter(CType(-2009030, BuiltInCategory))
        Dim cnZW As ElementFilter = New ElementCategoryFilter(CType(-2001336, BuiltInCategory))
        Dim cnZWX As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)
        Dim cnZWXC As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)

        Dim cnY As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Walls)
        Dim cnYZ As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Floors)
        Dim cnYZW As ElementFilter = New ElementCategoryFilter(CType(-2001392, BuiltInCategory))
        Dim cnYZWU As ElementFilter = New ElementCategoryFilter(CType(-2000181, BuiltInCategory))
        Dim cnYZWUR As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Ceilings)
        Dim cnYZWURE As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_CurtainWallPanels)
        Dim cnYU As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_Curtain_Systems)
        Dim cnYUY As ElementFilter = New ElementCategoryFilter(CType(-2001354, BuiltInCategory))
        ' The order of adding does not affect which elements pass, since the LogicalOrFilter
        ' accepts an element that matches any one entry.
        Dim categoryfilters As New List(Of ElementFilter)
        categoryfilters.Add(otherName)

        categoryfilters.Add(hide)
        categoryfilters.Add(index)
        categoryfilters.Add(cn)
        categoryfilters.Add(cnI)
        categoryfilters.Add(cnJ)

        categoryfilters.Add(cnH)
        categoryfilters.Add(cnC)
        categoryfilters.Add(cnW)

        categoryfilters.Add(cnZ)
        categoryfilters.Add(cnZW)
        categoryfilters.Add(cnZWX)

        categoryfilters.Add(cnZWXC)

        categoryfilters.Add(cnY)
        categoryfilters.Add(cnYZ)
        categoryfilters.Add(cnYZW)
        categoryfilters.Add(cnYZWU)
        categoryfilters.Add(cnYZWUR)
        categoryfilters.Add(cnYZWURE)
        categoryfilters.Add(cnYU)
        categoryfilters.Add(cnYUY)

        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds its category list at run time from one of two integer collections picked by funName,
    ''' then filters NoDataList the same way as the fixed-category functions. Returns Nothing for an
    ''' empty NoDataList.
    ''' </summary>
    Public Shared Function getAllData(doc As Document, NoDataList As List(Of ElementId), funName As String) As IList(Of Element)
        Dim categoryfilters As New List(Of ElementFilter)
        ' An exact string comparison. Any other value, including Nothing (which VB compares as an
        ' empty string), takes the TJElem branch.
        If funName = "家装" Then
            For Each ii As Integer In JZElem
                ' Each integer is cast to BuiltInCategory and wrapped in its own category filter,
                ' so one filter is created per entry of the chosen collection.
                categoryfilters.Add(New ElementCategoryFilter(CType(ii, BuiltInCategory)))
            Next
        Else
            For Each ii As Integer In TJElem
                categoryfilters.Add(New ElementCategoryFilter(CType(ii, BuiltInCategory)))
            Next
        End If
        Dim elemfilter As ElementFilter
        elemfilter = New LogicalOrFilter(categoryfilters)
        ' The check happens after the filter is built, so an empty NoDataList still returns
        ' Nothing even though the category list was fully assembled.
        If NoDataList.Count <> 0 Then

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, NoDataList)
            collector = collector.WherePasses(elemfilter)
            Dim elements1 As IList(Of Element) = collector.ToElements()
            Return elements1
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Scans the whole document, not a supplied id list, and returns the ids of placed doors.
    ''' OfClass(FamilyInstance) leaves out door family types, which share the Doors category. With
    ''' no doors it returns an empty list, not Nothing.
    ''' </summary>
    Public Shared Function GetDoor(doc As Document) As List(Of ElementId)
        Dim openingids As New List(Of ElementId)
        Dim filter As New FilteredElementCollector(doc)
        Dim openings As ICollection(Of Element) = filter.OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Doors).ToElements()
        ' With zero doors the loop runs from 0 To -1 and does not execute, leaving the list empty.
        For i = 0 To openings.Count - 1
            openingids.Add(openings(i).Id)
        Next
        Return openingids
    End Function
    ''' <summary>
    ''' Same as GetDoor but for the Windows category: whole-document scan, placed FamilyInstance
    ''' elements only, and an empty list when there are none.
    ''' </summary>
    Public Shared Function GetWindow(doc As Document) As List(Of ElementId)
        Dim openingids As New List(Of ElementId)
        Dim filter As New FilteredElementCollector(doc)
        Dim openings As ICollection(Of Element) = filter.OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Windows).ToElements()
        For i = 0 To openings.Count - 1
            openingids.Add(openings(i).Id)
        Next
        Return openingids
    End Function
    ''' <summary>
    ''' Returns door ids first, then window ids. The New list given to listOpeningID is replaced by
    ''' GetDoor's result, and the window ids are appended to that list before it is copied into
    ''' openingids.
    ''' </summary>
    Public Shared Function GetAllOpening(doc As Document) As List(Of ElementId)
        Dim openingids As New List(Of ElementId)
        Dim listOpeningID As New List(Of ElementId)
        listOpeningID = GetDoor(doc)
        listOpeningID.AddRange(GetWindow(doc))
        ' The copy into openingids keeps the same order as listOpeningID, so the returned list
        ' starts with all door ids and ends with all window ids.
        For Each ii As ElementId In listOpeningID
            openingids.Add(ii)
        Next
        Return openingids
    End Function
    ''' <summary>
    ''' Gathers type ids from many type classes, adds wall foundation type ids and then every room,
    ''' in the order of the calls. The list is never de-duplicated. Because FamilySymbol, WallType,
    ''' FloorType and the other type classes derive from ElementType, the ElementType collector
    ''' returns those ids again. A caller counting or iterating the list will therefore see repeats.
    ''' </summary>
    Public Shared Function GetRevitFamilyId(m_doc As Document) As List(Of ElementId)
        Dim itemids As New List(Of ElementId)
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(WallType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(FloorType)).ToElementIds())
        ' OfClass(ElementType) returns every element type in the document, so this single call
        ' already covers the classes queried before and after it.
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(ElementType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(TilePattern)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(CeilingType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(RoofType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(Architecture.GutterType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(Architecture.FasciaType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(PanelType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(CurtainSystemType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(MullionType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(Architecture.RailingType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(Architecture.TopRailType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(SlabEdgeType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(Architecture.CutMarkType)).ToElementIds())
        itemids.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(Architecture.StairsType)).ToElementIds())
        ' The ids returned by GetWallFoundationTypeIds are appended as they come, after all the
        ' class-based type ids.
        itemids.AddRange(RevitLibIxreVik.RevitVersionClass.GetWallFoundationTypeIds(m_doc))
        ' OfCategory without OfClass returns every element in the Rooms category. These are room
        ' instances, not types, so the list mixes type ids with room ids.
        itemids.AddRange(New FilteredElementCollector(m_doc).OfCategory(BuiltInCategory.OST_Rooms).ToElementIds())
        Return itemids
    End Function
End Class
End Namespace
