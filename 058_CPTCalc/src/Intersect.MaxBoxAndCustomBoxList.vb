' Builds padded bounding boxes around host elements and flat CustomBox records of element extents
' for intersection checks in a Revit model. CreateCustomBoxList and the GetLevelCustomBox
' overloads turn element bounding boxes into CustomBox entries, rounded to five decimals. The
' list-taking GetLMCMaxBox then matches those entries against a host box. GetLMCMaxBox and
' GetBoardMaxBox take the box ByRef and overwrite its Min and Max with the union of the matching
' neighbours' boxes plus fixed padding. Lengths are in feet, Revit's internal unit, except in the
' level overload, which works in integer millimetres through the 304.8 factor.
Imports System.Data.OleDb

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports Autodesk.Revit.UI

Imports ElevationLib

Partial Public Class Intersect
    ''' <summary>
    ''' 计算轴网类型构件的Box根据房间轮廓取所有层或单层的湿区
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="hostElem">轴网类型构件，如墙、地面、顶棚等查分时 这些创建的房间标记对象</param>
    ''' <param name="v"></param>
    ''' <param name="box"></param>
    Public Shared Sub GetLMCMaxBox(ByVal doc As Document, ByVal hostElem As Element, ByVal v As View3D,
                                   ByVal boxList As List(Of CustomBox), ByRef box As BoundingBoxXYZ)

        ' The outline is the box grown by 0.328 ft (100 mm) in X and Y, 0.0328 ft (10 mm) below
        ' and 1.9685 ft (600 mm) above.
        Dim min As XYZ = box.Min + New XYZ(-0.32808398950131235, -0.32808398950131235, -0.03280839895013123)
        Dim max As XYZ = box.Max + New XYZ(0.32808398950131235, 0.32808398950131235, 1.9685039370078738)

        ' The running extents start from the unpadded input box and only ever grow, so the result
        ' always covers the original box.
        Dim maxX As Double = box.Max.X
        Dim maxY As Double = box.Max.Y
        Dim maxZ As Double = box.Max.Z

        Dim minX As Double = box.Min.X
        Dim minY As Double = box.Min.Y
        Dim minZ As Double = box.Min.Z
        ' The host box is rounded to five decimals, the same precision the CustomBox builders
        ' store, so that faces that touch compare as equal.
        Dim tmp1 As Double = Math.Round(box.Min.X, 5)
        Dim tmp2 As Double = Math.Round(box.Max.X, 5)
        Dim tmp3 As Double = Math.Round(box.Min.Y, 5)
        Dim tmp4 As Double = Math.Round(box.Max.Y, 5)
        Dim tmp5 As Double = Math.Round(box.Min.Z, 5)
        Dim tmp6 As Double = Math.Round(box.Max.Z, 5)

        ' 相交
        Dim outline As New Outline(min, max)
        Dim filter As New BoundingBoxIntersectsFilter(outline)
        Dim collector As New FilteredElementCollector(doc)
        Dim idlist As New List(Of ElementId)
        ' An entry matches when its X span and its Y span each overlap the host span and its Z
        ' span strictly encloses the host's Z span. For example, with host X from 0 to 10, an
        ' entry from -2 to 3 matches through X2, and an entry from -5 to 20 matches through
        ' containment.
        Dim lis = From it In boxList Where ((it.X1 >= tmp1 AndAlso it.X1 <= tmp2) OrElse ((it.X2 >= tmp1 AndAlso it.X2 <= tmp2)) OrElse (it.X1 <= tmp1 AndAlso it.X2 >= tmp2)) _
                                       AndAlso ((it.Y1 >= tmp3 AndAlso it.Y1 <= tmp4) OrElse ((it.Y2 >= tmp3 AndAlso it.Y2 <= tmp4)) OrElse (it.Y1 <= tmp3 AndAlso it.Y2 >= tmp4)) _
                                       AndAlso (it.Z1 < tmp5 AndAlso it.Z2 > tmp6)
        If lis Is Nothing Then
            ' The padding is 0.328 ft (100 mm) outward in X and Y, 9.8425 ft (3000 mm) up and
            ' 0.19685 ft (60 mm) down.
            maxX = maxX + 0.32808398950131235
            maxY = maxY + 0.32808398950131235

            maxZ = maxZ + 9.84251968503937
            minX = minX - 0.32808398950131235
            minY = minY - 0.32808398950131235
            minZ = minZ - 0.19685039370078738
        Else
            Dim ft As Boolean = True
            For Each itCustom As CustomBox In lis
                ' Each matched ID is resolved back to an element through m_doc. Only elements
                ' whose component class name is "卫生台" widen the box.
                Dim itElem As Element = m_doc.GetElement(New ElementId(itCustom.ID))
                Dim classname As String = MemoryProperDataClass.GetComponentClassName(itElem, itElem.Document, "")
                If classname = "卫生台" Then
                    Dim boundbox As BoundingBoxXYZ = Nothing
                    ' The element's box is taken in the given 3D view when there is one, otherwise
                    ' in the element's owner view.
                    If Not v Is Nothing Then
                        boundbox = itElem.BoundingBox(v)
                    Else
                        boundbox = itElem.BoundingBox(doc.GetElement(itElem.OwnerViewId))
                    End If

                    If Not boundbox Is Nothing Then
                        ' The box is merged as a union. For example, a host X span from 0 to 10
                        ' and a matched box from -1 to 4 give -1 to 10 before padding.
                        maxX = Math.Max(maxX, boundbox.Max.X)
                        maxY = Math.Max(maxY, boundbox.Max.Y)
                        maxZ = Math.Max(maxZ, boundbox.Max.Z)

                        minX = Math.Min(minX, boundbox.Min.X)
                        minY = Math.Min(minY, boundbox.Min.Y)
                        minZ = Math.Min(minZ, boundbox.Min.Z)
                    End If
                    ft = True
                End If
            Next
            If ft = True Then
                maxX = maxX + 0.32808398950131235
                maxY = maxY + 0.32808398950131235
                maxZ = maxZ + 9.84251968503937
                minX = minX - 0.32808398950131235
                minY = minY - 0.32808398950131235
                minZ = minZ - 0.19685039370078738
            End If
        End If

        ' The caller's BoundingBoxXYZ object is changed in place through its Min and Max
        ' properties.
        Dim max1 As XYZ = New XYZ(maxX, maxY, maxZ)
        Dim min1 As XYZ = New XYZ(minX, minY, minZ)
        box.Max = max1
        box.Min = min1
    End Sub

    ''' <summary>
    ''' 计算轴网类型构件的Box根据房间轮廓取所有层或单层的湿区
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="hostElem">轴网类型构件，如墙、地面、顶棚等查分时 这些创建的房间标记对象</param>
    ''' <param name="v"></param>
    ''' <param name="box"></param>
    Public Shared Sub GetLMCMaxBox(ByVal doc As Document, ByVal hostElem As Element, ByVal v As View3D, ByRef box As BoundingBoxXYZ)

        ' This is the same padded outline as in the list overload, here passed to a
        ' BoundingBoxIntersectsFilter.
        Dim min As XYZ = box.Min + New XYZ(-0.32808398950131235, -0.32808398950131235, -0.03280839895013123)
        Dim max As XYZ = box.Max + New XYZ(0.32808398950131235, 0.32808398950131235, 1.9685039370078738)

        Dim maxX As Double = box.Max.X
        Dim maxY As Double = box.Max.Y
        Dim maxZ As Double = box.Max.Z

        Dim minX As Double = box.Min.X
        Dim minY As Double = box.Min.Y
        Dim minZ As Double = box.Min.Z

        ' 相交
        Dim outline As New Outline(min, max)
        Dim filter As New BoundingBoxIntersectsFilter(outline)
        Dim collector As New FilteredElementCollector(doc)
        Dim idlist As New List(Of ElementId)
        ' The candidates are wall instances, not wall types, whose bounding boxes intersect the
        ' padded outline.
        Dim lis = collector.OfClass(GetType(Wall)).WhereElementIsNotElementType().WherePasses(filter).ToElements
        If lis Is Nothing Then
            maxX = maxX + 0.32808398950131235
            maxY = maxY + 0.32808398950131235
            maxZ = maxZ + 9.84251968503937
            minX = minX - 0.32808398950131235
            minY = minY - 0.32808398950131235
            minZ = minZ - 0.19685039370078738
        Else
            Dim ft As Boolean = True
            For Each itElem As Element In lis
                ' Of those walls, only ones classed "卫生台" extend the box, with the same view
                ' choice, union and padding as the list overload.
                Dim classname As String = MemoryProperDataClass.GetComponentClassName(itElem, itElem.Document, "")
                If classname = "卫生台" Then
                    Dim boundbox As BoundingBoxXYZ = Nothing
                    If Not v Is Nothing Then
                        boundbox = itElem.BoundingBox(v)
                    Else
                        boundbox = itElem.BoundingBox(doc.GetElement(itElem.OwnerViewId))
                    End If

                    If Not boundbox Is Nothing Then
                        maxX = Math.Max(maxX, boundbox.Max.X)
                        maxY = Math.Max(maxY, boundbox.Max.Y)
                        maxZ = Math.Max(maxZ, boundbox.Max.Z)

                        minX = Math.Min(minX, boundbox.Min.X)
                        minY = Math.Min(minY, boundbox.Min.Y)
                        minZ = Math.Min(minZ, boundbox.Min.Z)
                    End If
                    ft = True
                End If
            Next
            If ft = True Then
                maxX = maxX + 0.32808398950131235
                maxY = maxY + 0.32808398950131235
                maxZ = maxZ + 9.84251968503937
                minX = minX - 0.32808398950131235
                minY = minY - 0.32808398950131235
                minZ = minZ - 0.19685039370078738
            End If
        End If

        Dim max1 As XYZ = New XYZ(maxX, maxY, maxZ)
        Dim min1 As XYZ = New XYZ(minX, minY, minZ)
        box.Max = max1
        box.Min = min1
    End Sub

    ''' <summary>
    ''' 计算板类型构件的Box根据房间轮廓取所有层或单层的湿区
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="hostElem">板类型构件，如顶棚、地面等对象</param>
    ''' <param name="v"></param>
    ''' <param name="box"></param>
    Public Shared Sub GetBoardMaxBox(ByVal doc As Document, ByVal hostElem As Element, ByVal v As View3D, ByRef box As BoundingBoxXYZ)
        ' The search outline here is much wider: 16.4 ft (5000 mm) in X and Y and 19.685 ft (6000
        ' mm) in Z, each way.
        Dim min As XYZ = box.Min + New XYZ(-16.404199475065617, -16.404199475065617, -19.68503937007874)
        Dim max As XYZ = box.Max + New XYZ(16.404199475065617, 16.404199475065617, 19.68503937007874)

        Dim maxX As Double = box.Max.X
        Dim maxY As Double = box.Max.Y
        Dim maxZ As Double = box.Max.Z

        Dim minX As Double = box.Min.X
        Dim minY As Double = box.Min.Y
        Dim minZ As Double = box.Min.Z

        ' 相交
        Dim outline As New Outline(min, max)
        Dim filter As New BoundingBoxIntersectsFilter(outline)
        Dim collector As New FilteredElementCollector(doc)
        Dim idlist As New List(Of ElementId)
        ' HostedSweep instances whose boxes intersect that outline are the candidates.
        Dim lis = collector.OfClass(GetType(HostedSweep)).WhereElementIsNotElementType().WherePasses(filter).ToElements
        If lis Is Nothing Then
        Else
            For Each it As Element In lis
                Dim nm As String = RevitLib.RevitDBOClass.GetProperValue(it, doc, "")
                If nm IsNot Nothing AndAlso nm.Length > 0 Then
                    ' Only sweeps whose GetProperValue text is "模板和支撑" are considered.
                    If nm = "模板和支撑" Then
                        ' A sweep counts only when its extensible-storage value under the resource
                        ' key "FSMD" equals the host element's integer id, which ties the sweep to
                        ' this host. The stored text has to be numeric, because CInt is applied to
                        ' it.
                        Dim val As String = BaseGraphy.GetExtensibleStorageValue(it, CptEnumResourceOperate.GetResource("FSMD"))
                        If Not String.IsNullOrEmpty(val) AndAlso CInt(val) = hostElem.Id.IntegerValue Then
                            Dim boundbox As BoundingBoxXYZ = Nothing
                            If Not v Is Nothing Then
                                ' The box is taken in the given view when there is one, otherwise
                                ' in the sweep's owner view.
                                boundbox = it.BoundingBox(v)
                            Else
                                boundbox = it.BoundingBox(doc.GetElement(it.OwnerViewId))
                            End If

                            If Not boundbox Is Nothing Then
                                maxX = Math.Max(maxX, boundbox.Max.X)
                                maxY = Math.Max(maxY, boundbox.Max.Y)
                                maxZ = Math.Max(maxZ, boundbox.Max.Z)

                                minX = Math.Min(minX, boundbox.Min.X)
                                minY = Math.Min(minY, boundbox.Min.Y)
                                minZ = Math.Min(minZ, boundbox.Min.Z)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The final padding is applied whether or not any sweep matched: 1.64 ft (500 mm) in X and
        ' Y and 32.8 ft (10000 mm) up and down.
        Dim max1 As XYZ = New XYZ(maxX, maxY, maxZ) + New XYZ(1.6404199475065617, 1.6404199475065617, 32.808398950131235)
        Dim min1 As XYZ = New XYZ(minX, minY, minZ) + New XYZ(-1.6404199475065617, -1.6404199475065617, -32.808398950131235)
        box.Max = max1
        box.Min = min1
    End Sub
    ''' <summary>
    ''' 创建自定义对象的集合
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems">用于求交得对象集合</param>
    ''' <returns></returns>
    Public Shared Function CreateCustomBoxList(ByVal doc As Document, ByVal elems As List(Of Element)) As List(Of CustomBox)
        Dim v3 As Autodesk.Revit.DB.View3D = Nothing
        Dim collector3D As New FilteredElementCollector(doc)
        ' When the document has no 3D views at all, the function returns Nothing. An empty list
        ' instead means that no element had a box, so callers must handle both results.
        Dim templateunitList As List(Of Element) = collector3D.OfClass(GetType(Autodesk.Revit.DB.View3D)).ToElements

        If templateunitList.Count = 0 Then Return Nothing

        ' The first 3D view named "删除分析" is used. If there is none, v3 stays Nothing and
        ' BoundingBox(Nothing) gives the element's model-space box.
        For Each ite As View3D In templateunitList
            If ite.Name = "删除分析" Then
                v3 = ite
                Exit For
            End If
        Next
        Dim box3DList As List(Of CustomBox) = New List(Of CustomBox)
        For Each it_Elem As Element In elems
            ' Elements with no box in that view are skipped, so the list can be shorter than
            ' elems.
            Dim box As BoundingBoxXYZ = it_Elem.BoundingBox(v3)
            If Not box Is Nothing Then
                Dim item As CustomBox = New CustomBox
                item.ID = it_Elem.Id.IntegerValue
                ' Coordinates are rounded to five decimals, and GetLMCMaxBox rounds the host box
                ' the same way before comparing.
                item.X1 = Math.Round(box.Min.X, 5)
                item.X2 = Math.Round(box.Max.X, 5)
                item.Y1 = Math.Round(box.Min.Y, 5)
                item.Y2 = Math.Round(box.Max.Y, 5)
                item.Z1 = Math.Round(box.Min.Z, 5)
                item.Z2 = Math.Round(box.Max.Z, 5)
                box3DList.Add(item)
            End If
        Next
        Return box3DList
    End Function

    ''' <summary>
    ''' 获取一层板的模型对象
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listClassifiedElem">分类的所有构件对象</param>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Shared Function GetLevelCustomBox(ByVal doc As Document, ByVal listClassifiedElem As List(Of Element), ByVal v As View3D) As List(Of CustomBox)
        Dim box3DList As List(Of CustomBox) = New List(Of CustomBox)
        ' A null or empty input returns an empty list rather than Nothing.
        If listClassifiedElem Is Nothing OrElse listClassifiedElem.Count = 0 Then Return box3DList
        For Each it_Elem As Element In listClassifiedElem
            Dim box As BoundingBoxXYZ = Nothing
            ' The given 3D view is preferred; otherwise the element's owner view is used.
            If Not v Is Nothing Then
                box = it_Elem.BoundingBox(v)
            Else
                box = it_Elem.BoundingBox(doc.GetElement(it_Elem.OwnerViewId))
            End If
            If Not box Is Nothing Then
                Dim item As CustomBox = New CustomBox
                item.ID = it_Elem.Id.IntegerValue
                item.X1 = Math.Round(box.Min.X, 5)
                item.X2 = Math.Round(box.Max.X, 5)
                item.Y1 = Math.Round(box.Min.Y, 5)
                item.Y2 = Math.Round(box.Max.Y, 5)
                item.Z1 = Math.Round(box.Min.Z, 5)
                item.Z2 = Math.Round(box.Max.Z, 5)
                box3DList.Add(item)
            End If
        Next

        Return box3DList
    End Function

    ''' <summary>
    ''' The level band is searched in linkDoc when one is given, otherwise in doc. offsetZ is added
    ''' to the millimetre elevations, so it is in millimetres.
    ''' </summary>
    Public Shared Function GetLevelCustomBox(ByVal doc As Document, ByVal levelid As ElementId, ByVal listLevels As List(Of Element), ByVal v As View3D, Optional ByVal linkDoc As Document = Nothing, Optional ByVal offsetZ As Double = 0) As List(Of CustomBox)
        Dim box3DList As List(Of CustomBox) = New List(Of CustomBox)

        If linkDoc Is Nothing Then
            linkDoc = doc
        End If

        Dim curlevel As Element = doc.GetElement(levelid)
        Dim lower As Element = Nothing
        Dim upper As Element = Nothing
        Dim upper1 As Element = Nothing
        Dim upper2 As Element = Nothing
        ' The first call looks up lower and upper around the current level. The next two calls
        ' take upper1 from the lower-side result seeded at lower, and upper2 from the upper-side
        ' result seeded at upper, widening the window by one more level each way.
        Elevation.GetLowerUpperLevel(doc, curlevel, listLevels, lower, upper)
        Elevation.GetLowerUpperLevel(doc, lower, listLevels, upper1, Nothing)
        Elevation.GetLowerUpperLevel(doc, upper, listLevels, Nothing, upper2)

        ' Elevations are converted from feet to whole millimetres; for example, 9.8425 ft × 304.8
        ' gives 3000 mm. Both casts require upper1 and upper2 to be Level objects.
        Dim minElve As Integer = ((CType(upper1, Level)).ProjectElevation) * 304.8
        Dim maxElve As Integer = ((CType(upper2, Level)).ProjectElevation) * 304.8
        ' When the lookup from lower returns lower itself, the bottom bound drops a further 20000
        ' mm. The top bound rises by 20000 mm in the same way when upper2 is upper.
        If lower.Id.IntegerValue = upper1.Id.IntegerValue Then
            minElve = minElve - 20000
        End If

        If upper.Id.IntegerValue = upper2.Id.IntegerValue Then
            maxElve = maxElve + 20000
        End If

        ' offsetZ shifts both bounds by the same amount. The sums are stored back into Integer
        ' variables, so fractional millimetres are rounded.
        minElve = minElve + offsetZ
        maxElve = maxElve + offsetZ

        ' X and Y span the whole Integer range, so only Z limits the search. Z runs from 3000 mm
        ' below minElve to 2000 mm above maxElve, converted back to feet. For example, minElve
        ' 3000 and maxElve 9000 give Z from 0 to about 36.09 ft.
        Dim point1 As New XYZ(Integer.MinValue, Integer.MinValue, (minElve - 3000) / 304.8)
        Dim point2 As New XYZ(Integer.MaxValue, Integer.MaxValue, (maxElve + 2000) / 304.8)
        Dim boundbox As New BoundingBoxXYZ
        boundbox.Min = point1
        boundbox.Max = point2

        ' Elements come from linkDoc, but owner views are still resolved with doc.GetElement.
        Dim classifyElements As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(linkDoc, boundbox)
        If classifyElements Is Nothing OrElse classifyElements.Count = 0 Then Return box3DList

        For Each it_Elem As Element In classifyElements
            Dim box As BoundingBoxXYZ = Nothing
            If Not v Is Nothing Then
                box = it_Elem.BoundingBox(v)
            Else
                box = it_Elem.BoundingBox(doc.GetElement(it_Elem.OwnerViewId))
            End If
            If Not box Is Nothing Then
                ' Elements with an empty class name get a fixed name from their runtime type:
                ' stairs landing, slab edge, room or opening. Any other element without a name is
                ' skipped.
                Dim classname As String = MemoryProperDataClass.GetComponentClassName(it_Elem, it_Elem.Document, "")
                If classname = "" Then
                    If TypeOf it_Elem Is StairsLanding Then
                        classname = "楼梯"
                    ElseIf TypeOf it_Elem Is SlabEdge Then
                        classname = "地面"
                    ElseIf TypeOf it_Elem Is Room Then
                        classname = "房间"
                    ElseIf TypeOf it_Elem Is Opening Then
                        classname = "洞口"
                    Else
                        Continue For
                    End If
                End If
                ' When colClassnameInDB holds names, it acts as an allow-list. When it is Nothing
                ' or empty, every element with a name passes.
                If Not colClassnameInDB Is Nothing AndAlso colClassnameInDB.Count > 0 Then
                    If Not colClassnameInDB.Contains(classname) Then
                        Continue For
                    End If
                End If
                ' The entry uses the same five-decimal rounding as the other builders, so it
                ' compares consistently with GetLMCMaxBox's rounded host box.
                Dim item As CustomBox = New CustomBox
                item.ID = it_Elem.Id.IntegerValue
                item.X1 = Math.Round(box.Min.X, 5)
                item.X2 = Math.Round(box.Max.X, 5)
                item.Y1 = Math.Round(box.Min.Y, 5)
                item.Y2 = Math.Round(box.Max.Y, 5)
                item.Z1 = Math.Round(box.Min.Z, 5)
                item.Z2 = Math.Round(box.Max.Z, 5)
                box3DList.Add(item)
            End If
        Next
        Return box3DList
    End Function
End Class
