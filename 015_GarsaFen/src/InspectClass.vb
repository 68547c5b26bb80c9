' Finds modelling problems in a Revit document: elements that duplicate or sit inside another of
' the same kind, elements outside their level's height band, openings outside their host, and
' beams whose justification reads zero once joined to walls. It also joins and unjoins walls and
' general geometry. GetAllElem must run first, because it fills the per-level id collections and
' the selection list that every inspection method reads. IsBH and IsBHEx do the per-element solid
' comparisons and append their findings to the three public id lists. Callers read those lists or
' the returned id lists. Several methods open their own transactions, so they must be called
' outside any open transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Data.SqlClient
Imports Autodesk.Revit.Attributes
Imports System.Collections.ObjectModel

Imports BC = GarsaFen.ProgressDlgClass
Imports ComponentFunctionLib.GeometryCalculate
Imports RevitGeometryLib.GeometryGraphy
Imports ComponentFunctionLib.GeometryClass

Imports ComponentFunctionLib.GeometryMath
Imports ComponentFunctionLib
Imports GarsaFen.BasicSet
Imports System.Math

Imports RevitLibIxreVik
Imports RevitLibIxreVik.GetRevitElementClass
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitIntersectClass
Imports RevitLibIxreVik.GetRevitReinforceClass


Public Class InspectClass
    ''' <summary>
    ''' Ids of elements whose whole solid lies inside a same-category neighbour, appended by IsBH;
    ''' an id added here is removed again when the overlap proves to be a full coincidence.
    ''' </summary>
    Public m_AllBHelemIds As List(Of ElementId)
    ''' <summary>
    ''' Ids appended by IsBH when an element overlaps a neighbour and both are point-based, both
    ''' parallel lines, or both concentric arcs of equal radius; one element can be added once per
    ''' qualifying neighbour, so ids may repeat.
    ''' </summary>
    Public m_BHelemIds As List(Of ElementId)
    ''' <summary>
    ''' Ids of elements whose solid coincides with a neighbour's, since the intersection volume
    ''' equals both volumes; filled by IsBH and IsBHEx.
    ''' </summary>
    Public m_CFelemIds As List(Of ElementId)

    ''' <summary>
    ''' Selection tags passed to GetAllElem; GetNonBelongFloorlevel reads them later, so it stays
    ''' Nothing until GetAllElem has run.
    ''' </summary>
    Private m_selectTypes As List(Of String) = Nothing

    ''' <summary>
    ''' Each of these six collections maps Level.Id.ToString to a List(Of ElementId) for one element
    ''' kind; GetAllElem adds an entry for every level it is given, so looking up a level that was
    ''' not passed to it raises an error.
    ''' </summary>
    Private m_Columns As Collection = Nothing
    Private m_Walls As Collection = Nothing
    Private m_Beams As Collection = Nothing
    Private m_Floors As Collection = Nothing
    Private m_Openings As Collection = Nothing
    Private m_Bases As Collection = Nothing

    ''' <summary>
    ''' Rebuilds all id lists and collections from scratch, then makes one pass over the levels per
    ''' element kind; for each level it gathers ids by class name, but only when the kind's tag is
    ''' in selectTypes.
    ''' </summary>
    Public Sub GetAllElem(ByVal doc As Document, ByVal levels As List(Of Level), ByVal selectTypes As List(Of String))
        m_selectTypes = selectTypes

        m_AllBHelemIds = New List(Of ElementId)
        m_BHelemIds = New List(Of ElementId)
        m_CFelemIds = New List(Of ElementId)

        m_Columns = New Collection
        m_Walls = New Collection
        m_Beams = New Collection
        m_Floors = New Collection
        m_Openings = New Collection
        m_Bases = New Collection

        For Each lev As Level In levels
            Dim elemIds As New List(Of ElementId)
            If selectTypes.Contains("柱") Then
                '首先获取柱子对象
                For Each clsName As String In m_ColumnClassNames
                    ' Ids from every column class name for this level are concatenated; the list
                    ' is not de-duplicated.
                    elemIds.AddRange(GetLevelBoxElementIdByClassName(doc, clsName, lev))
                Next
            End If

            ' The entry is added even when the list is empty, so later loops can index every level
            ' without a Contains check; Collection.Add rejects a repeated key, so a level listed
            ' twice in levels throws here.
            m_Columns.Add(elemIds, lev.Id.ToString)
        Next

        For Each lev As Level In levels
            Dim elemIds As New List(Of ElementId)
            If selectTypes.Contains("墙") Then
                'STEP 1 获取所有的墙柱梁 可能会包括外面的墙
                For Each clsName As String In m_WallClassNames
                    elemIds.AddRange(GetLevelBoxElementIdByClassName(doc, clsName, lev))
                Next
            End If

            m_Walls.Add(elemIds, lev.Id.ToString)
        Next

        For Each lev As Level In levels
            Dim elemIds As New List(Of ElementId)
            If selectTypes.Contains("梁") Then
                '获取梁
                For Each clsName As String In m_BeamClassNames
                    elemIds.AddRange(GetLevelBoxElementIdByClassName(doc, clsName, lev))
                Next
                ' Beams are gathered from two class-name lists, and both feed the same per-level
                ' list.
                For Each clsName As String In m_BeamClassNames2
                    elemIds.AddRange(GetLevelBoxElementIdByClassName(doc, clsName, lev))
                Next
            End If

            m_Beams.Add(elemIds, lev.Id.ToString)
        Next

        For Each lev As Level In levels
            Dim elemIds As New List(Of ElementId)
            If selectTypes.Contains("板") Then
                'STEP 3 获取所有的板
                elemIds.AddRange(GetLevelBoxElementIdByClassName(doc, "现浇板", lev))
            End If

            m_Floors.Add(elemIds, lev.Id.ToString)
        Next

        For Each lev As Level In levels
            Dim elemIds As New List(Of ElementId)
            If selectTypes.Contains("门窗洞") Then
                '再次引入门窗洞
                For Each clsName As String In m_OpeningClassNames
                    elemIds.AddRange(GetLevelBoxElementIdByClassName(doc, clsName, lev))
                Next
            End If

            m_Openings.Add(elemIds, lev.Id.ToString)
        Next

        For Each lev As Level In levels
            Dim elemIds As New List(Of ElementId)
            If selectTypes.Contains("基础") Then
                '获取基础 自定义
                For Each clsName As String In m_BaseClassNames
                    elemIds.AddRange(GetLevelBoxElementIdByClassName(doc, clsName, lev))
                Next
            End If

            m_Bases.Add(elemIds, lev.Id.ToString)
        Next
    End Sub

    '连接所有的墙
    Public Sub JoinAllWall(ByVal doc As Document, ByVal levels As List(Of Level))
        ' Works on every wall instance in the document; the levels argument is not read. The first
        ' transaction allows joins at both wall ends and is committed before the second
        ' transaction sets both ends to Abut, so the join types are set on walls whose ends
        ' already allow joins.
        Dim coll As New FilteredElementCollector(doc)
        Dim elems As IList(Of Element) = coll.OfClass(GetType(Wall)).WhereElementIsNotElementType().ToElements()

        Dim Trans As New Transaction(doc, "Join")
        Dim Pro As New ProgressClass
        Pro.StartProgress("模型连接！")
        Trans.Start()

        Dim progressNo As Long = 0
        Dim stype As String = String.Empty
        For Each elem As Element In elems
            progressNo += 1
            ' Progress is the item's position as a percentage of the total, e.g. the 25th of 200
            ' walls gives 12.5.
            Pro.SetProgress("正在执行模型连接！", CDbl(progressNo) / CDbl(elems.Count) * 100)

            ' The component-type property is read from each element; walls whose value is one of
            ' the six finish or decoration kinds below are left untouched in both passes.
            stype = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)

            If TypeOf elem Is Wall Then
                Dim wall As Wall = elem
                If stype = "内墙面" OrElse stype = "外墙面" OrElse stype = "墙裙" OrElse stype = "踢脚线" OrElse stype = "独立柱面" OrElse stype = "梁侧装饰" Then
                    Continue For
                End If

                ' A failure on one wall is swallowed so the remaining walls are still processed.
                Try
                    WallUtils.AllowWallJoinAtEnd(wall, 0)
                    WallUtils.AllowWallJoinAtEnd(wall, 1)
                Catch ex As Exception
                End Try
            End If
        Next

        Trans.Commit()

        Trans.Start()
        progressNo = 0
        For Each elem As Element In elems
            progressNo += 1
            Pro.SetProgress("正在执行模型连接！", CDbl(progressNo) / CDbl(elems.Count) * 100)

            stype = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)

            If TypeOf elem Is Wall Then
                If stype = "内墙面" OrElse stype = "外墙面" OrElse stype = "墙裙" OrElse stype = "踢脚线" OrElse stype = "独立柱面" OrElse stype = "梁侧装饰" Then
                    Continue For
                End If
                ' JoinType is indexed by wall end, 0 and 1; a failure on one wall is swallowed.
                Dim lCurve As LocationCurve = elem.Location
                Try
                    lCurve.JoinType(0) = JoinType.Abut
                    lCurve.JoinType(1) = JoinType.Abut
                Catch ex As Exception
                End Try

            End If
        Next
        Trans.Commit()
        Pro.EndProgress()
    End Sub

    Public Sub JoinAllGeometry(ByVal doc As Document, ByVal levels As List(Of Level))
        ' Makes a temporary 3D view, takes every element id visible in it, and asks
        ' GetAllInterElems to fill colAllInterElems with each element's intersecting neighbours.
        ' It then joins each element only to neighbours of its own category, all inside one
        ' transaction.
        Dim Pro As New ProgressClass
        Pro.StartProgress("模型连接！")

        '物体
        Dim elemIds As List(Of ElementId)

        Dim trans As New Transaction(doc, "Everything")
        'Step1.首先获取所有的几何图元形成三维视图 3.获取所有的墙模型线id和墙柱梁id
        Dim V3D As View3D = Part3DViewClass.Create3DView(doc, "临时三维视图", True)
        elemIds = New FilteredElementCollector(doc, V3D.Id).ToElementIds

        'Step2.遍历所有的图元，对于相交物体集合进行处理
        Dim allBoxes As List(Of CustomBox) = RevitClass.CreateCustomBoxList(doc, elemIds, V3D)
        Dim colAllInterElems As Collection = Nothing
        ' colAllInterElems comes back keyed by the element id's integer value as a string;
        ' RetriveAppointClassElements depends on that key form.
        GetAllInterElems(allBoxes, V3D, doc, elemIds, colAllInterElems, False, False, False, False)

        ' With no ids there is nothing to join, so the method leaves before any transaction
        ' starts.
        If elemIds Is Nothing OrElse elemIds.Count = 0 Then
            Return
        End If

        Try
            trans.Start()
            Dim progressNo As Integer = 0
            For Each elemId As ElementId In elemIds
                progressNo += 1
                Pro.SetProgress("正在执行模型连接！", CDbl(progressNo) / CDbl(elemIds.Count) * 100)
                ' Neighbours of a different category are dropped here, so walls join only walls,
                ' framing only framing, and so on.
                Dim interColl As Collection = RetriveAppointClassElements(elemId, colAllInterElems)

                If interColl Is Nothing OrElse interColl.Count = 0 Then
                    Continue For
                End If

                RevitVersionClass.JoinGeometry(doc, doc.GetElement(elemId), interColl)
            Next
        Catch ex As Exception
        Finally
            ' Any exception ends the loop early, but the Finally block still commits the joins
            ' made so far and closes the progress display.
            If trans.HasStarted Then
                Pro.SetProgress("正在执行模型连接！", 100)
                trans.Commit()
            End If

            Pro.EndProgress()
        End Try
    End Sub

    Public Function GetJoinElementIds(ByVal doc As Document, ByVal levels As List(Of Level), ByVal V3D As View3D) As List(Of ElementId)
        ' Two modes. When levels covers every floor level, it returns every wall and
        ' structural-framing id visible in V3D and then deletes that view. Otherwise it slices
        ' V3D's section box into one height band per level and gathers ids from each band.
        Dim result As New List(Of ElementId)

        ' Compares only the counts, so the whole-model branch runs whenever the two lists have the
        ' same length.
        If levels.Count = GetFloorLevels(doc).Count Then
            If V3D Is Nothing Then
                MsgBox("模型连接时发生异常！", , "提示：")
                Return result
            End If

            Dim coll As New FilteredElementCollector(doc, V3D.Id)
            result = coll.OfClass(GetType(Wall)).ToElementIds()
            coll = New FilteredElementCollector(doc, V3D.Id)
            ' Framing ids are appended after the wall ids, using a fresh collector because a
            ' collector's filters accumulate.
            result.AddRange(coll.OfCategory(BuiltInCategory.OST_StructuralFraming).ToElementIds)

            Dim trans As New Transaction(doc, "Everything")
            trans.Start()
            Try
                doc.Delete(V3D.Id)
            Catch ex As Exception
                trans.RollBack()
            End Try

            trans.Commit()
        Else
            result = New List(Of ElementId)
            ' The same BoundingBoxXYZ is changed in place for each level; only its Z limits are
            ' replaced, and X and Y keep the section box's extents.
            Dim Box As BoundingBoxXYZ = V3D.GetSectionBox
            For Each lev As Level In levels
                Dim curFloor As Level = GetLastFloorLevel(doc, lev)
                Dim nextFloor As Level = GetNextFloorLevel(doc, lev)
                ' Levels that lack either neighbouring floor level are skipped and contribute no
                ' ids.
                If curFloor Is Nothing OrElse nextFloor Is Nothing Then
                    Continue For
                End If

                ' The band runs from 1 below the current floor level to 1 above the next one, e.g.
                ' elevations 10 and 20 give Z from 9 to 21.
                Box.Max = New XYZ(Box.Max.X, Box.Max.Y, nextFloor.Elevation + 1)
                Box.Min = New XYZ(Box.Min.X, Box.Min.Y, curFloor.Elevation - 1)

                Dim joinElemIds As List(Of ElementId) = GetElementIdByBoxEx(doc, lev.Id, Box, Nothing, V3D)
                result.AddRange(joinElemIds)
            Next
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the ids of the intersecting elements of the element's own category, as JoinGeometry takes them, or an
    ''' empty collection when the element has no entry or no intersecting elements.
    ''' </summary>
    Public Function RetriveAppointClassElements(ByVal elemId As ElementId, ByVal colAllInterElems As Collection) As Collection
        Dim interColl As New Collection

        Dim coll As Collection = Nothing
        ' The lookup key must be the integer id as a string, the same form used when
        ' colAllInterElems was built.
        If colAllInterElems.Contains(elemId.IntegerValue.ToString) Then
            coll = colAllInterElems(elemId.IntegerValue.ToString)
        End If

        If coll Is Nothing OrElse coll.Count = 0 Then
            Return interColl
        End If

        ' The element's own category is found through the first neighbour's Document; the early
        ' return above guarantees that neighbour exists.
        Dim str As String = CType(CType(coll(1), Element).Document.GetElement(elemId).Category.Id.IntegerValue, BuiltInCategory).ToString

        For Each elem As Element In coll
            ' Categories are compared by their BuiltInCategory names, and matching neighbours are
            ' returned by id, as JoinGeometry takes them.
            Dim str2 As String = CType(elem.Category.Id.IntegerValue, BuiltInCategory).ToString
            If str.Equals(str2) Then
                interColl.Add(elem.Id)
            End If
        Next

        Return interColl
    End Function

    Public Sub UnjoinAllGeometry(ByVal doc As Document, ByVal Elems As List(Of Element))
        ' Unjoins every given element inside one transaction; if any call throws, the loop stops
        ' and the Finally block commits what was already unjoined.
        Dim Pro As New ProgressClass
        Pro.StartProgress("模型检查中！")
        Dim trans As New Transaction(doc, "Everything")
        Try
            trans.Start()

            Dim progressNo As Integer = 0
            For Each elem As Element In Elems
                progressNo += 1
                Pro.SetProgress("模型检查中！", CDbl(progressNo) / CDbl(Elems.Count) * 100)
                RevitVersionClass.UnjoinGeometry(doc, elem, False)
            Next
        Catch ex As Exception
        Finally
            If trans.HasStarted Then
                Pro.SetProgress("模型检查中！", 100)
                trans.Commit()
            End If

            Pro.EndProgress()
        End Try
    End Sub

    '1 检查同一层是否有重叠构件
    Public Sub GetRepeatElemIds(ByVal doc As Document, ByVal levels As List(Of Level))
        Dim V3D As View3D
        ' Uses the active view when it is 3D; otherwise it creates a temporary 3D view, which is
        ' needed to read element bounding boxes.
        If TypeOf doc.ActiveView Is View3D Then
            V3D = doc.ActiveView
        Else
            V3D = Part3DViewClass.Create3DView(doc, "临时三维视图", True)
        End If
        If V3D Is Nothing Then
            Return
        End If

        ' Each element is compared only with elements of the same kind on the same level.
        ' Candidates come from a bounding-box query over that level's list, and IsBHEx records
        ' exact duplicates in m_CFelemIds.
        For Each lev As Level In levels
            For Each elemId As ElementId In CType(m_Columns(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                ' The bounding box is read in V3D, so an element hidden or cut away in that view
                ' can give a box that differs from its full extent.
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Columns(lev.Id.ToString))
                IsBHEx(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Walls(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Walls(lev.Id.ToString))
                IsBHEx(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Beams(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Beams(lev.Id.ToString))
                IsBHEx(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Floors(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Floors(lev.Id.ToString))
                IsBHEx(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Openings(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Openings(lev.Id.ToString))
                IsBHEx(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Bases(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Bases(lev.Id.ToString))
                IsBHEx(doc, elem, interElems)
            Next
        Next
    End Sub

    '2 检查包含的构件
    Public Sub GetContainElemIds(ByVal doc As Document, ByVal levels As List(Of Level))
        Dim V3D As View3D
        ' Uses the same view choice and traversal as GetRepeatElemIds, but calls IsBH. IsBH
        ' records contained elements and coincident ones, not only exact duplicates.
        If TypeOf doc.ActiveView Is View3D Then
            V3D = doc.ActiveView
        Else
            V3D = Part3DViewClass.Create3DView(doc, "临时三维视图", True)
        End If
        If V3D Is Nothing Then
            Return
        End If

        For Each lev As Level In levels
            For Each elemId As ElementId In CType(m_Columns(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Columns(lev.Id.ToString))
                IsBH(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Walls(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Walls(lev.Id.ToString))
                IsBH(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Beams(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Beams(lev.Id.ToString))
                IsBH(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Floors(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Floors(lev.Id.ToString))
                IsBH(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Openings(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Openings(lev.Id.ToString))
                IsBH(doc, elem, interElems)
            Next

            For Each elemId As ElementId In CType(m_Bases(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)
                Dim elemBound As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                Dim interElems As List(Of Element) = GetElementByBox(doc, elemBound, m_Bases(lev.Id.ToString))
                IsBH(doc, elem, interElems)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns 0 when no neighbour overlaps, and 1 when the element lies inside a neighbour. It
    ''' returns 2 when the element overlaps a neighbour at a point location, on a parallel line or
    ''' on an equal concentric arc, and 2 can overwrite an earlier 1. When an element exactly
    ''' coincides with a neighbour, it moves the id to m_CFelemIds and returns 1 at once.
    ''' </summary>
    Public Function IsBH(ByVal doc As Document, ByVal elem As Element, ByRef InElems As List(Of Element)) As Integer
        Dim result As Integer = 0

        Dim InColl As New List(Of Integer)
        For Each kp As Element In InElems
            ' The element itself appears among the box candidates and is skipped.
            If kp.Id = elem.Id Then
                Continue For
            End If

            If kp.Category.Id.IntegerValue <> elem.Category.Id.IntegerValue Then
                Continue For
            End If

            ' Candidates must share the element's Location class, so a point-based and a
            ' curve-based element are never compared.
            If kp.Location.GetType IsNot elem.Location.GetType Then
                Continue For
            End If

            '【本次修改：2022年7月11日13点17分】
            '修改原因：【添加条件：要求连接几何后的曲线类型不为曲线】
            If TypeOf elem.Location Is LocationCurve Then
                Dim curve_s As Curve = CType(elem.Location, LocationCurve).Curve
                Dim curve_i As Curve = CType(kp.Location, LocationCurve).Curve
                ' Curve-based candidates must also share the curve class, so a line is never
                ' compared with an arc.
                If curve_s.GetType IsNot curve_i.GetType Then
                    Continue For
                End If
            End If

            InColl.Add(kp.Id.IntegerValue)
        Next

        Dim JColl As IList(Of Element) = Nothing
        RevitClass.GetElementByJoin(doc, elem, JColl)
        ' If the element is joined to anything, it is unjoined in its own committed transaction
        ' before intersections are queried; the model stays unjoined afterwards.
        If JColl.Count <> 0 Then
            '连接分离
            Dim trans As New Transaction(doc, "UnJoin")
            trans.Start()
            RevitVersionClass.UnjoinGeometry(doc, elem)
            trans.Commit()
        End If

        Dim flg As Boolean = False
        Dim elems As New List(Of Element)
        Dim colls As IList(Of Element) = Nothing
        RevitClass.GetElementByInteserct(doc, elem, colls)
        ' Only neighbours that both really intersect the element and passed the candidate filters
        ' are compared by solid.
        If colls IsNot Nothing Then
            For Each kp As Element In colls
                If InColl.Contains(kp.Id.IntegerValue) Then
                    elems.Add(kp)
                End If
            Next
        End If

        If elems.Count = 0 Then
            Return 0
        End If

        ' All of the element's solids are unioned into one, so volumes are compared for the whole
        ' element, e.g. disjoint parts of volume 2 and 3 give 5.
        Dim elem_solids As List(Of Solid) = GetSolidFromInstance(doc, elem)
        Dim mainSolid As Solid = Nothing
        For Each elem_solid As Solid In elem_solids
            If mainSolid Is Nothing Then
                mainSolid = elem_solid
            Else
                mainSolid = BooleanOperationsUtils.ExecuteBooleanOperation(mainSolid, elem_solid, BooleanOperationsType.Union)
            End If
        Next

        For Each elem_InTer As Element In elems
            Dim elemInterSolids As List(Of Solid) = GetSolidFromInstance(doc, elem_InTer)
            Dim mainInterSolid As Solid = Nothing
            For Each elem_solid As Solid In elemInterSolids
                If mainInterSolid Is Nothing Then
                    mainInterSolid = elem_solid
                Else
                    mainInterSolid = BooleanOperationsUtils.ExecuteBooleanOperation(mainInterSolid, elem_solid, BooleanOperationsType.Union)
                End If
            Next

            ' The common part of the two elements; a missing or zero-volume result means they only
            ' touch, so that neighbour is skipped.
            Dim comSolid As Solid = BooleanOperationsUtils.ExecuteBooleanOperation(mainSolid, mainInterSolid, BooleanOperationsType.Intersect)
            If comSolid Is Nothing OrElse GeometryMath.double_equals(comSolid.Volume, 0) Then
                Continue For
            End If


            ' An intersection equal to the element's own volume means the element lies wholly
            ' inside the neighbour, e.g. volumes 4, 4 and neighbour 6. If the neighbour's volume
            ' is also 4, the two coincide.
            If GeometryMath.double_equals(comSolid.Volume, mainSolid.Volume) Then
                m_AllBHelemIds.Add(elem.Id)
                result = 1

                '【本次修改：2022年11月09日13点36分】
                '修改原因：【添加条件：两个元素的体积相等的情况下，如果完全重合则重复】
                If GeometryMath.double_equals(comSolid.Volume, mainInterSolid.Volume) Then
                    ' Remove takes out the id that was just added, so a coincident element is
                    ' listed only in m_CFelemIds.
                    m_AllBHelemIds.Remove(elem.Id)
                    m_CFelemIds.Add(elem.Id)

                    Return result
                End If
            End If

            ' This orientation test also runs for neighbours already counted as containing the
            ' element, so result can change from 1 to 2.
            If TypeOf elem.Location Is LocationPoint Then
                m_BHelemIds.Add(elem.Id)
                result = 2
            ElseIf TypeOf elem.Location Is LocationCurve Then
                Dim lCurve As Curve = CType(elem.Location, LocationCurve).Curve
                Dim lCurve_i As Curve = CType(elem_InTer.Location, LocationCurve).Curve
                If TypeOf lCurve Is Line Then
                    ' Only the line directions are compared; an angle of 0 or PI means parallel or
                    ' opposite. The nonzero overlap volume found above already shows that the two
                    ' lines touch.
                    Dim normal_1 As XYZ = lCurve.GetEndPoint(1) - lCurve.GetEndPoint(0)
                    Dim normal_2 As XYZ = lCurve_i.GetEndPoint(1) - lCurve_i.GetEndPoint(0)
                    Dim angle_normal As Double = normal_1.AngleTo(normal_2)

                    If GeometryMath.double_equals(angle_normal, 0) OrElse GeometryMath.double_equals(angle_normal, PI) Then
                        m_BHelemIds.Add(elem.Id)
                        result = 2
                    End If
                ElseIf TypeOf lCurve Is Arc Then
                    Dim arc_s As Arc = lCurve
                    Dim arc_c As Arc = lCurve_i
                    ' Arcs count as aligned only when they share a centre, within IsSameXYZ's
                    ' tolerance, and have equal radii.
                    If IsSameXYZ(arc_s.Center, arc_c.Center) AndAlso GeometryMath.double_equals(arc_s.Radius, arc_c.Radius) Then
                        m_BHelemIds.Add(elem.Id)
                        result = 2
                    End If
                End If
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Uses the same candidate filtering, unjoining and solid unions as IsBH, but records only
    ''' exact coincidence in m_CFelemIds. The loop stops at the first coincident neighbour, so each
    ''' call adds at most one id, and the return value is always 1.
    ''' </summary>
    Public Function IsBHEx(ByVal doc As Document, ByVal elem As Element, ByRef InElems As List(Of Element)) As Integer
        Dim InColl As New List(Of Integer)
        For Each kp As Element In InElems
            If kp.Id = elem.Id Then
                Continue For
            End If

            If kp.Category.Id.IntegerValue <> elem.Category.Id.IntegerValue Then
                Continue For
            End If

            If kp.Location.GetType IsNot elem.Location.GetType Then
                Continue For
            End If

            If TypeOf elem.Location Is LocationCurve Then
                Dim curve_s As Curve = CType(elem.Location, LocationCurve).Curve
                Dim curve_i As Curve = CType(kp.Location, LocationCurve).Curve
                If curve_s.GetType IsNot curve_i.GetType Then
                    Continue For
                End If
            End If

            InColl.Add(kp.Id.IntegerValue)
        Next

        Dim JColl As IList(Of Element) = Nothing
        RevitClass.GetElementByJoin(doc, elem, JColl)
        If JColl.Count <> 0 Then
            '连接分离
            Dim trans As New Transaction(doc, "UnJoin")
            trans.Start()
            RevitVersionClass.UnjoinGeometry(doc, elem)
            trans.Commit()
        End If

        Dim flg As Boolean = False
        Dim elems As New List(Of Element)
        Dim colls As IList(Of Element) = Nothing
        RevitClass.GetElementByInteserct(doc, elem, colls)
        If colls IsNot Nothing Then
            For Each kp As Element In colls
                If InColl.Contains(kp.Id.IntegerValue) Then
                    elems.Add(kp)
                End If
            Next
        End If

        If elems.Count = 0 Then
            Return 0
        End If

        Dim elem_solids As List(Of Solid) = GetSolidFromInstance(doc, elem)
        Dim mainSolid As Solid = Nothing
        For Each elem_solid As Solid In elem_solids
            If mainSolid Is Nothing Then
                mainSolid = elem_solid
            Else
                mainSolid = BooleanOperationsUtils.ExecuteBooleanOperation(mainSolid, elem_solid, BooleanOperationsType.Union)
            End If
        Next

        For Each elem_InTer As Element In elems
            Dim elemInterSolids As List(Of Solid) = GetSolidFromInstance(doc, elem_InTer)
            Dim mainInterSolid As Solid = Nothing
            For Each elem_solid As Solid In elemInterSolids
                If mainInterSolid Is Nothing Then
                    mainInterSolid = elem_solid
                Else
                    mainInterSolid = BooleanOperationsUtils.ExecuteBooleanOperation(mainInterSolid, elem_solid, BooleanOperationsType.Union)
                End If
            Next

            ' Unequal volumes cannot coincide, so the Boolean intersection is skipped for them.
            If Not GeometryMath.double_equals(mainSolid.Volume, mainInterSolid.Volume) Then
                Continue For
            End If

            Dim comSolid As Solid = BooleanOperationsUtils.ExecuteBooleanOperation(mainSolid, mainInterSolid, BooleanOperationsType.Intersect)
            ' Coincidence requires a nonzero intersection equal to the element's volume; since
            ' both volumes are already equal, the two solids fill the same space.
            If comSolid IsNot Nothing AndAlso Not GeometryMath.double_equals(comSolid.Volume, 0) _
            AndAlso GeometryMath.double_equals(comSolid.Volume, mainSolid.Volume) Then
                m_CFelemIds.Add(elem.Id)

                Exit For
            End If
        Next

        Return 1
    End Function

    Public Function IsRepeat(ByVal doc As Document, ByVal elem1 As Element, ByVal elem2 As Element, ByVal LType As Integer) As Boolean
        ' Point-based elements match when their plan positions are less than 0.2 apart.
        ' Curve-based elements match on equal endpoints or on the overlap test below. Floors match
        ' on their first upper face, and any other LType returns False.
        Dim dis As Double = 0.2

        If LType = 1 Then
            Dim pt1 As XYZ = GetLocationPoint(elem1)
            Dim pt2 As XYZ = GetLocationPoint(elem2)

            If pt1 Is Nothing OrElse pt2 Is Nothing Then
                Return False
            End If

            Dim pt1H As New XYZ(pt1.X, pt1.Y, 0)
            Dim pt2H As New XYZ(pt2.X, pt2.Y, 0)

            ' Z is dropped, so elements stacked at different heights still match, e.g. (0,0,0) and
            ' (0.1,0.1,10) are about 0.141 apart in plan, which is under 0.2, so the result is
            ' True.
            If pt1H.DistanceTo(pt2H) < dis Then
                Return True
            End If
        ElseIf LType = 2 Then
            Dim Curve1 As Curve = GetLocationCurve(elem1)
            Dim Curve2 As Curve = GetLocationCurve(elem2)

            If Curve1 Is Nothing OrElse Curve2 Is Nothing Then
                Return False
            End If

            If Curve1.GetType IsNot Curve2.GetType Then
                Return False
            End If

            ' Lengths are compared with exact equality, not double_equals, so curves that differ
            ' only by rounding take the Else branch.
            If Curve1.Length = Curve2.Length Then
                Dim pt11 As XYZ = Curve1.GetEndPoint(0)
                Dim pt12 As XYZ = Curve1.GetEndPoint(1)

                Dim pt21 As XYZ = Curve2.GetEndPoint(0)
                Dim pt22 As XYZ = Curve2.GetEndPoint(1)

                If IsSameXYZ(pt11, pt21) AndAlso IsSameXYZ(pt12, pt22) Then
                    Return True
                End If

                ' The endpoints are also compared in reverse, so the same curve drawn the other
                ' way round still counts as a repeat.
                If IsSameXYZ(pt11, pt22) AndAlso IsSameXYZ(pt12, pt21) Then
                    Return True
                End If
            Else
                Dim temp As Curve = Nothing
                ' The swap puts the longer curve in Curve1 before the endpoint test.
                If Curve1.Length < Curve2.Length Then
                    temp = Curve2
                    Curve2 = Curve1
                    Curve1 = temp
                End If

                Dim pt11 As XYZ = Curve1.GetEndPoint(0)
                Dim pt12 As XYZ = Curve1.GetEndPoint(1)
                Dim pt21 As XYZ = Curve2.GetEndPoint(0)
                Dim pt22 As XYZ = Curve2.GetEndPoint(1)

                Dim normal1 As XYZ = pt12 - pt11
                Dim normal2 As XYZ = pt22 - pt21

                ' The directions must match exactly, with an angle of 0; opposite directions, an
                ' angle of PI, do not count here.
                If GeometryMath.double_equals(normal1.AngleTo(normal2), 0) Then
                    If PtOnCurve(pt11, Curve2) AndAlso PtOnCurve(pt12, Curve2) Then
                        Return True
                    End If
                End If
            End If
        ElseIf LType = 3 Then
            ' Floors are compared by the first upper face of each: equal areas, and points at UV
            ' (0.5, 0.5) less than 0.2 apart.
            If TypeOf elem1 Is Floor AndAlso TypeOf elem2 Is Floor Then
                Dim lfaces1 As List(Of PlanarFace) = GetUFaceFromInstance(doc, doc.Application, elem1)
                Dim lfaces2 As List(Of PlanarFace) = GetUFaceFromInstance(doc, doc.Application, elem2)

                If lfaces1.Count > 0 AndAlso lfaces2.Count > 0 Then
                    Dim face1 As Face = lfaces1(0)
                    Dim face2 As Face = lfaces2(0)

                    If GeometryMath.double_equals(face1.Area, face2.Area) Then
                        If face1.Evaluate(New UV(0.5, 0.5)).DistanceTo(face2.Evaluate(New UV(0.5, 0.5))) < dis Then
                            Return True
                        End If
                    End If
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Runs the same checks as IsRepeat, in the same order, with the same 0.2 distance; a change to
    ''' one method does not change the other.
    ''' </summary>
    Public Function IsRepeat_Old(ByVal doc As Document, ByVal elem1 As Element, ByVal elem2 As Element, ByVal LType As Integer) As Boolean
        Dim dis As Double = 0.2

        If LType = 1 Then
            Dim pt1 As XYZ = GetLocationPoint(elem1)
            Dim pt2 As XYZ = GetLocationPoint(elem2)

            If pt1 Is Nothing OrElse pt2 Is Nothing Then
                Return False
            End If

            Dim pt1H As New XYZ(pt1.X, pt1.Y, 0)
            Dim pt2H As New XYZ(pt2.X, pt2.Y, 0)

            If pt1H.DistanceTo(pt2H) < dis Then
                Return True
            End If
        ElseIf LType = 2 Then
            Dim Curve1 As Curve = GetLocationCurve(elem1)
            Dim Curve2 As Curve = GetLocationCurve(elem2)

            If Curve1 Is Nothing OrElse Curve2 Is Nothing Then
                Return False
            End If

            If Curve1.GetType IsNot Curve2.GetType Then
                Return False
            End If

            If Curve1.Length = Curve2.Length Then
                Dim pt11 As XYZ = Curve1.GetEndPoint(0)
                Dim pt12 As XYZ = Curve1.GetEndPoint(1)

                Dim pt21 As XYZ = Curve2.GetEndPoint(0)
                Dim pt22 As XYZ = Curve2.GetEndPoint(1)

                If IsSameXYZ(pt11, pt21) AndAlso IsSameXYZ(pt12, pt22) Then
                    Return True
                End If

                If IsSameXYZ(pt11, pt22) AndAlso IsSameXYZ(pt12, pt21) Then
                    Return True
                End If
            Else
                Dim temp As Curve = Nothing
                If Curve1.Length < Curve2.Length Then
                    temp = Curve2
                    Curve2 = Curve1
                    Curve1 = temp
                End If

                Dim pt11 As XYZ = Curve1.GetEndPoint(0)
                Dim pt12 As XYZ = Curve1.GetEndPoint(1)
                Dim pt21 As XYZ = Curve2.GetEndPoint(0)
                Dim pt22 As XYZ = Curve2.GetEndPoint(1)

                Dim normal1 As XYZ = pt12 - pt11
                Dim normal2 As XYZ = pt22 - pt21

                If GeometryMath.double_equals(normal1.AngleTo(normal2), 0) Then
                    If PtOnCurve(pt11, Curve2) AndAlso PtOnCurve(pt12, Curve2) Then
                        Return True
                    End If
                End If
            End If
        ElseIf LType = 3 Then
            If TypeOf elem1 Is Floor AndAlso TypeOf elem2 Is Floor Then
                Dim lfaces1 As List(Of PlanarFace) = GetUFaceFromInstance(doc, doc.Application, elem1)
                Dim lfaces2 As List(Of PlanarFace) = GetUFaceFromInstance(doc, doc.Application, elem2)

                If lfaces1.Count > 0 AndAlso lfaces2.Count > 0 Then
                    Dim face1 As Face = lfaces1(0)
                    Dim face2 As Face = lfaces2(0)

                    If GeometryMath.double_equals(face1.Area, face2.Area) Then
                        If face1.Evaluate(New UV(0.5, 0.5)).DistanceTo(face2.Evaluate(New UV(0.5, 0.5))) < dis Then
                            Return True
                        End If
                    End If
                End If
            End If
        End If

        Return False
    End Function

    '3 检查不属于标高的构件
    Public Function GetNonBelongFloorlevel(ByVal doc As Document, ByVal levels As List(Of Level)) As List(Of ElementId)
        ' For each level the band runs from its elevation up to the next floor level's elevation,
        ' or 50 above it when there is none. Each element kind tests a different reference height
        ' against that band. Afterwards, slabs and beams tied to the first floor level are added
        ' as well. An id can appear more than once in the result.
        Dim result As New List(Of ElementId)

        For Each lev As Level In levels
            Dim Minz As Double = lev.Elevation
            ' The 50 is used only when GetNextFloorLevel finds nothing above this level.
            Dim Maxz As Double = Minz + 50

            Dim nextlev As Level = GetNextFloorLevel(doc, lev)
            If nextlev IsNot Nothing Then
                Maxz = nextlev.Elevation
            End If

            '柱子
            For Each elemId As ElementId In CType(m_Columns(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)

                Dim lfaces As List(Of PlanarFace) = GetDFaceFromInstance(doc, doc.Application, elem)
                If lfaces.Count = 0 Then
                    Continue For
                End If

                Dim lface As PlanarFace = lfaces(0)
                ' Uses the origin of the column's first lower face. It is flagged when clearly
                ' below the band's bottom, or at or above its top, e.g. with band 0 to 10 a bottom
                ' at 10 is flagged and one at 0 is not.
                If Not GeometryMath.double_equals(lface.Origin.Z, Minz) AndAlso lface.Origin.Z < Minz Then
                    result.Add(elem.Id)
                ElseIf GeometryMath.double_equals(lface.Origin.Z, Maxz) OrElse lface.Origin.Z > Maxz Then
                    result.Add(elem.Id)
                End If
            Next

            '墙
            For Each elemId As ElementId In CType(m_Walls(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)

                ' A wall's base height is its base level's elevation plus its base offset, e.g.
                ' level 3 with offset -0.5 gives 2.5, which is below a band starting at 3, so the
                ' wall is flagged.
                Dim stlevid As ElementId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
                Dim stlev As Level = doc.GetElement(stlevid)

                Dim Offset As Double = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble

                If Not GeometryMath.double_equals(stlev.Elevation + Offset, Minz) AndAlso stlev.Elevation + Offset < Minz Then
                    result.Add(elem.Id)
                ElseIf GeometryMath.double_equals(stlev.Elevation + Offset, Maxz) OrElse stlev.Elevation + Offset > Maxz Then
                    result.Add(elem.Id)
                End If
            Next

            '梁
            For Each elemId As ElementId In CType(m_Beams(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)

                Dim lcurve As Curve = GetLocationCurve(elem)
                Dim pt1 As XYZ = lcurve.GetEndPoint(0)
                Dim pt2 As XYZ = lcurve.GetEndPoint(1)

                ' Either endpoint outside the band flags the beam, and the ElseIf chain adds it
                ' only once; unlike columns, an end lying exactly at the top is not flagged.
                If Not GeometryMath.double_equals(pt1.Z, Minz) AndAlso pt1.Z < Minz Then
                    result.Add(elem.Id)
                ElseIf Not GeometryMath.double_equals(pt1.Z, Maxz) AndAlso pt1.Z > Maxz Then
                    result.Add(elem.Id)
                ElseIf Not GeometryMath.double_equals(pt2.Z, Minz) AndAlso pt2.Z < Minz Then
                    result.Add(elem.Id)
                ElseIf Not GeometryMath.double_equals(pt2.Z, Maxz) AndAlso pt2.Z > Maxz Then
                    result.Add(elem.Id)
                End If
            Next

            '板
            For Each elemId As ElementId In CType(m_Floors(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)

                Dim lfaces As List(Of PlanarFace) = GetUFaceFromInstance(doc, doc.Application, elem)
                If lfaces.Count = 0 Then
                    Continue For
                End If

                Dim lface As Face = lfaces(0)

                ' Despite the names, maxpz ends as the lowest of the four corner heights and minpz
                ' as the highest; the 9999 and -9999 starting values are replaced by the first Min
                ' and Max.
                Dim maxpz As Double = 9999
                Dim minpz As Double = -9999

                ' The corners are the face points at UV (0,0), (0,1), (1,1) and (1,0), e.g.
                ' heights 3, 3, 3.2 and 3 give maxpz 3 and minpz 3.2.
                maxpz = Min(lface.Evaluate(New UV(0, 0)).Z, maxpz)
                maxpz = Min(lface.Evaluate(New UV(0, 1)).Z, maxpz)
                maxpz = Min(lface.Evaluate(New UV(1, 1)).Z, maxpz)
                maxpz = Min(lface.Evaluate(New UV(1, 0)).Z, maxpz)

                minpz = Max(lface.Evaluate(New UV(0, 0)).Z, minpz)
                minpz = Max(lface.Evaluate(New UV(0, 1)).Z, minpz)
                minpz = Max(lface.Evaluate(New UV(1, 1)).Z, minpz)
                minpz = Max(lface.Evaluate(New UV(1, 0)).Z, minpz)

                ' The slab is flagged when its lowest corner is below the band or its highest
                ' corner is above it.
                If Not GeometryMath.double_equals(maxpz, Minz) AndAlso maxpz < Minz Then
                    result.Add(elem.Id)
                ElseIf Not GeometryMath.double_equals(minpz, Maxz) AndAlso minpz > Maxz Then
                    result.Add(elem.Id)
                End If
            Next

            '门窗洞
            For Each elemId As ElementId In CType(m_Openings(lev.Id.ToString), List(Of ElementId))
                Dim elem As Element = doc.GetElement(elemId)

                Dim pt As XYZ = GetLocationPoint(elem)
                ' Openings use their location point's Z, with the same bounds as columns: clearly
                ' below the bottom, or at or above the top.
                If Not GeometryMath.double_equals(pt.Z, Minz) AndAlso pt.Z < Minz Then
                    result.Add(elem.Id)
                ElseIf GeometryMath.double_equals(pt.Z, Maxz) OrElse pt.Z > Maxz Then
                    result.Add(elem.Id)
                End If
            Next
        Next

        ' This check uses only the first entry from GetFloorLevels, whatever levels was passed,
        ' and it depends on the selection tags saved by GetAllElem.
        Dim floorlevels As List(Of Level) = GetFloorLevels(doc)
        If floorlevels.Count > 0 Then
            Dim lev As Level = floorlevels(0)
            '检查板 现浇板
            If m_selectTypes.Contains("板") Then
                Dim ids1 As ICollection(Of ElementId) = GetElementIdByClassName(doc, "现浇板")

                Dim elemFilter As New ElementLevelFilter(lev.Id)
                ' Slabs whose level is that first floor level are all added, with no height test.
                Dim ids2 As ICollection(Of ElementId) = New FilteredElementCollector(doc, ids1).WherePasses(elemFilter).ToElementIds
                result.AddRange(ids2)
            End If

            '检查大梁
            If m_selectTypes.Contains("梁") Then
                Dim elemids As New List(Of ElementId)
                Dim elems As New List(Of Element)
                For Each ss As String In RevitDBOClass.m_BeamClassNames
                    elems.AddRange(GetElementByClassName(doc, ss))
                Next

                For Each elem As Element In elems
                    ' Beams from every class name are scanned in the whole model, and those whose
                    ' reference level is the first floor level are added.
                    Dim para As Parameter = elem.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
                    If para IsNot Nothing Then
                        Dim templevelid As ElementId = para.AsElementId
                        If lev.Id.IntegerValue = templevelid.IntegerValue Then
                            elemids.Add(elem.Id)
                        End If
                    End If
                Next

                result.AddRange(elemids)
            End If
        End If

        Return result
    End Function

    '检查没有生成的门窗洞
    Public Function GetFailedOpenings(ByVal doc As Document, ByVal levels As List(Of Level)) As List(Of ElementId)
        Dim result As New List(Of ElementId)

        ' Flags hosted openings that do not lie wholly inside their host's bounding box widened by
        ' 6 on each side in X and Y. Openings without a host are skipped.
        Dim V3D As View3D
        If TypeOf doc.ActiveView Is View3D Then
            V3D = doc.ActiveView
        Else
            V3D = Part3DViewClass.Create3DView(doc, "临时三维视图", True)
        End If
        If V3D Is Nothing Then
            Return result
        End If

        For Each lev As Level In levels
            For Each elemId As ElementId In CType(m_Openings(lev.Id.ToString), List(Of ElementId))
                Dim win As FamilyInstance = TryCast(doc.GetElement(elemId), FamilyInstance)

                Dim Host As Element = win.Host
                If Host Is Nothing Then
                    Continue For
                End If

                Dim ElemIds As New List(Of ElementId)
                ElemIds.Add(win.Id)

                Dim bba As BoundingBoxXYZ = Host.get_BoundingBox(V3D)
                With bba
                    ' The box is widened in X and Y only; its Z range stays the host's own, so an
                    ' opening that extends above or below the host fails the test.
                    .Min -= New XYZ(6, 6, 0)
                    .Max += New XYZ(6, 6, 0)
                End With

                Dim bbi As New BoundingBoxIsInsideFilter(New Outline(bba.Min, bba.Max))

                ' The collector holds only the opening's id, so an empty result means its box is
                ' not fully inside the widened outline, e.g. a host spanning X 0 to 20 allows X -6
                ' to 26.
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(doc, ElemIds).WherePasses(bbi)
                Dim intersectElements As IList(Of Element) = collector1.ToElements()
                If intersectElements.Count = 0 Then
                    result.Add(win.Id)
                End If
            Next
        Next

        Return result
    End Function

    Public Function GetFailedBeams(ByVal doc As Document, ByVal levels As List(Of Level)) As List(Of ElementId)
        ' For each beam that intersects walls on its level, it joins the beam to those walls with
        ' the beam taking precedence. The Z_JUSTIFICATION value is read while the joins are in
        ' place, and then the joins are removed in a second transaction.
        Dim result As New List(Of ElementId)

        For Each lev As Level In levels
            For Each elemId As ElementId In CType(m_Beams(lev.Id.ToString), List(Of ElementId))
                Dim beam As FamilyInstance = TryCast(doc.GetElement(elemId), FamilyInstance)
                Dim interElems As New List(Of Element)
                Dim Intercols As IList(Of Element) = Nothing
                ' Only walls from the same level's list count, so walls collected for other levels
                ' or not selected are ignored.
                Dim Wallids As List(Of ElementId) = m_Walls(lev.Id.ToString)

                RevitClass.GetElementByInteserct(doc, beam, Intercols)
                If Intercols IsNot Nothing Then
                    For Each bba As Element In Intercols
                        If Wallids.Contains(bba.Id) Then
                            interElems.Add(bba)
                        End If
                    Next
                End If

                If interElems.Count <> 0 Then
                    '需要检查
                    Dim trans As New Transaction(doc, "Inspect Elem")
                    trans.Start()
                    For Each interElem As Element In interElems
                        JoinGeometryUtils.JoinGeometry(doc, beam, interElem)
                        ' SwitchJoinOrder is called right after each join, so the order is the
                        ' reverse of what JoinGeometry set.
                        JoinGeometryUtils.SwitchJoinOrder(doc, beam, interElem)
                    Next
                    trans.Commit()

                    ' The value is read after the first commit, so it reflects the joined state;
                    ' beams reading zero are reported.
                    If GeometryMath.double_equals(beam.Parameter(BuiltInParameter.Z_JUSTIFICATION).AsDouble, 0) Then
                        result.Add(beam.Id)
                    End If

                    ' The committed Transaction object is started again to undo the joins, leaving
                    ' the beams unjoined from those walls.
                    trans.Start()
                    For Each interElem As Element In interElems
                        JoinGeometryUtils.UnjoinGeometry(doc, beam, interElem)
                    Next
                    trans.Commit()
                End If
            Next
        Next

        Return result
    End Function

End Class
