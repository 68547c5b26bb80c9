' Keeps a per-element list of ConduitLineItem entries as JSON text in the "配线信息" property of Revit
' elements, using CommInit.PropertyOperate to read and write the property and Newtonsoft.Json to
' convert it. GetLayoutList is the read path and SetLayoutList the write path, and every other
' method goes through them. The bulk methods scan the whole document with a
' FilteredElementCollector and keep elements whose "构件类型" property matches fixed values. They then
' read, edit and write back each element's list in turn. Most methods match entries across
' elements by Name.
Imports Autodesk.Revit.DB
Imports AZCommInit
Imports Newtonsoft.Json
Imports RevitDevHelper
Imports WelreMex

Public Class LayoutLinesBLL
    ''' <summary>
    ''' Document that every collector scan in this class runs against; it is set once by the
    ''' constructor.
    ''' </summary>
    Private _doc As Document
    Public Sub New(ByVal doc As Document)
        _doc = doc
    End Sub
    ''' <summary>
    ''' 获取配线信息
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function GetLayoutList(ByVal elem As Element) As List(Of ConduitLineItem)
        ' Stays Nothing when the property is empty or the JSON is the literal null, so this method
        ' can return Nothing and every caller checks for it before use.
        Dim listResult As List(Of ConduitLineItem)
        Dim jsonValue As String = CommInit.PropertyOperate.GetPropertyValue(elem, "配线信息")
        If Not String.IsNullOrEmpty(jsonValue) Then
            Dim items As List(Of ConduitLineItem) = JsonConvert.DeserializeObject(Of List(Of ConduitLineItem))(jsonValue)
            If items IsNot Nothing Then
                listResult = items
                For Each conduit As ConduitLineItem In listResult
                    ' Entries stored without LinesLength get it recomputed through
                    ' ResetLinesLength(True). The value exists only in memory until the list is
                    ' written back through SetLayoutList.
                    If String.IsNullOrEmpty(conduit.LinesLength) Then
                        conduit.ResetLinesLength(True)
                    End If
                Next
            End If
        End If
        Return listResult
    End Function
    ''' <summary>
    ''' 追加配线信息
    ''' </summary>
    ''' <param name="newListItems">新的配线信息</param>
    ''' <param name="existsListItems">已有的配线信息</param>
    ''' <returns></returns>
    Private Function AppendLayoutList(ByVal newListItems As List(Of ConduitLineItem), ByVal existsListItems As List(Of ConduitLineItem)) As List(Of ConduitLineItem)
        ' With no stored list, the new list itself is returned; with one, the stored list is
        ' changed in place and returned.
        If existsListItems IsNot Nothing Then
            For Each newItem As ConduitLineItem In newListItems
                Dim conduit As ConduitLineItem
                ' Merge is keyed on Name and uses the first stored match. For example, stored [A,
                ' B] plus new [B, C] gives [A, B merged with the new B via AppendItem, C], and the
                ' order of stored entries is kept.
                conduit = existsListItems.FirstOrDefault(Function(i) i.Name.Equals(newItem.Name))
                If conduit IsNot Nothing Then
                    conduit.AppendItem(newItem)
                Else
                    existsListItems.Add(newItem)
                End If
            Next
            Return existsListItems
        Else
            ' The caller's list is returned as the same reference, so serializing it writes
            ' exactly what was passed in.
            Return newListItems
        End If
    End Function
    Public Sub SetLayoutList(ByVal elem As Element, listData As List(Of ConduitLineItem), Optional ByVal IsCover As Boolean = True)
        ' IsCover True, the default, replaces the stored list outright. False reads the stored
        ' list and merges listData into it by Name.
        If Not IsCover Then
            Dim listItems As List(Of ConduitLineItem) = GetLayoutList(elem)
            Dim listResult As List(Of ConduitLineItem)
            listResult = AppendLayoutList(listData, listItems)
            Dim json As String = JsonConvert.SerializeObject(listResult)
            CommInit.PropertyOperate.SetPropertyValue(elem, "配线信息", json)
        Else
            Dim json As String = JsonConvert.SerializeObject(listData)
            CommInit.PropertyOperate.SetPropertyValue(elem, "配线信息", json)
        End If
    End Sub
    ''' <summary>
    ''' 批量设置
    ''' </summary>
    ''' <param name="hashLoopIds"></param>
    ''' <param name="listData"></param>
    Public Sub SetLayoutListByLoops(ByVal hashLoopIds As HashSet(Of String), ByVal listData As List(Of ConduitLineItem), Optional ByVal IsCover As Boolean = True)
        Dim listElements As IEnumerable(Of Element)
        ' Only "桥架" and "配管" elements are taken here, not "电缆沟" as in the other scans. The
        ' element's "系统ID" must also be one of hashLoopIds.
        listElements = (New FilteredElementCollector(_doc)).WhereElementIsNotElementType() _
            .Where(Function(e) CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("桥架") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("配管")) _
            .Where(Function(e) hashLoopIds.Contains(CommInit.PropertyOperate.GetPropertyValue(e, "系统ID")))
        If listElements IsNot Nothing AndAlso listElements.Count > 0 Then
            ' A null or empty listData writes nothing, so this method cannot be used to clear the
            ' lists of the matched elements.
            If listData IsNot Nothing AndAlso listData.Count > 0 Then
                For Each elem As Element In listElements
                    ' Each element is merged or overwritten on its own, in the same way
                    ' SetLayoutList does for a single element.
                    If Not IsCover Then
                        Dim listItems As List(Of ConduitLineItem) = GetLayoutList(elem)
                        Dim listResult As List(Of ConduitLineItem)
                        listResult = AppendLayoutList(listData, listItems)
                        Dim json As String = JsonConvert.SerializeObject(listResult)
                        CommInit.PropertyOperate.SetPropertyValue(elem, "配线信息", json)
                    Else
                        Dim json As String = JsonConvert.SerializeObject(listData)
                        CommInit.PropertyOperate.SetPropertyValue(elem, "配线信息", json)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' 配线信息修改时，更新配线信息
    ''' </summary>
    ''' <param name="newItem">新配线信息</param>
    ''' <param name="originName">原配线名称</param>
    Public Sub UpdateLayoutInfo(ByVal newItem As ConduitLineItem, ByVal originName As String)
        ' An empty originName makes the call do nothing, because no stored entry can be matched by
        ' it.
        If Not String.IsNullOrEmpty(originName) Then
            Dim listElements As IEnumerable(Of Element) = _
                (New FilteredElementCollector(_doc)).WhereElementIsNotElementType() _
                .Where(Function(e) CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("桥架") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("配管") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("电缆沟"))
            If listElements IsNot Nothing AndAlso listElements.Count > 0 Then
                For Each elem As Element In listElements
                    Dim listItems As List(Of ConduitLineItem) = GetLayoutList(elem)
                    If listItems IsNot Nothing Then
                        ' Only the first entry carrying the old name is renamed, and only Name is
                        ' taken from newItem. Elements without a match are not rewritten.
                        Dim conduitItem As ConduitLineItem = listItems.FirstOrDefault(Function(l) l.Name.Equals(originName))
                        If conduitItem IsNot Nothing Then
                            conduitItem.Name = newItem.Name
                            ' This uses the default overwrite mode, so the whole edited list,
                            ' including any LinesLength filled on read, is stored.
                            SetLayoutList(elem, listItems)
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' 更新配管信息
    ''' </summary>
    ''' <param name="listItem">必须传入数方信息中的条目</param>
    Public Sub UpdateLayoutInfo(ByVal listItem As List(Of ConduitLineItem))
        ' The same three "构件类型" values are scanned as in the rename overload, so "电缆沟" elements
        ' are updated too.
        Dim listElements As IEnumerable(Of Element) = _
            (New FilteredElementCollector(_doc)).WhereElementIsNotElementType() _
            .Where(Function(e) CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("桥架") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("配管") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("电缆沟"))
        If listElements IsNot Nothing AndAlso listElements.Count > 0 Then
            For Each elem As Element In listElements
                Dim listItems As List(Of ConduitLineItem) = GetLayoutList(elem)
                If listItems IsNot Nothing Then
                    ' Each incoming entry is looked up by Name in this element's list. Names that
                    ' are absent here are skipped rather than added.
                    For Each newItem As ConduitLineItem In listItem
                        Dim conduitItem As ConduitLineItem = listItems.FirstOrDefault(Function(l) l.Name.Equals(newItem.Name))
                        If conduitItem IsNot Nothing Then
                            ' Only these four fields are copied; Name stays the match key and all
                            ' other stored fields keep their values.
                            conduitItem.LineCount = newItem.LineCount
                            conduitItem.Scale = newItem.Scale
                            conduitItem.WeakStrongElec = newItem.WeakStrongElec
                            conduitItem.Specification = newItem.Specification
                        End If
                    Next
                    ' Every element with a stored list is rewritten, even when none of its entries
                    ' matched.
                    SetLayoutList(elem, listItems)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 删除配线信息
    ''' </summary>
    ''' <param name="conduitItem">配线信息Item</param>
    Public Sub DeleteLayoutInfo(ByVal conduitItem As ConduitLineItem)
        Dim listElements As IEnumerable(Of Element) = _
            (New FilteredElementCollector(_doc)).WhereElementIsNotElementType() _
            .Where(Function(e) CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("桥架") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("配管") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("电缆沟"))
        If listElements IsNot Nothing AndAlso listElements.Count > 0 Then
            For Each elem As Element In listElements
                Dim listItems As List(Of ConduitLineItem) = GetLayoutList(elem)
                If listItems IsNot Nothing Then
                    ' Removal is by Name and takes only the first entry with that name; duplicates
                    ' after it stay.
                    Dim item As ConduitLineItem = listItems.FirstOrDefault(Function(l) l.Name.Equals(conduitItem.Name))
                    If item IsNot Nothing Then
                        listItems.Remove(item)
                    End If
                    ' Written back even when nothing was removed.
                    SetLayoutList(elem, listItems)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 删除配线信息
    ''' </summary>
    ''' <param name="listConduitItems">配线信息Item</param>
    Public Sub DeleteLayoutInfo(ByVal listConduitItems As List(Of ConduitLineItem))
        Dim listElements As IEnumerable(Of Element) = _
            (New FilteredElementCollector(_doc)).WhereElementIsNotElementType() _
            .Where(Function(e) CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("桥架") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("配管") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("电缆沟"))
        If listElements IsNot Nothing AndAlso listElements.Count > 0 Then
            For Each elem As Element In listElements
                ' Each element is handled by the element overload below, which compares entries by
                ' equality rather than by Name.
                DeleteLayoutInfo(elem, listConduitItems)
            Next
        End If
    End Sub
    Public Sub DeleteLayoutInfo(ByVal elem As Element, listItems As List(Of ConduitLineItem))
        Dim listConduitItems As List(Of ConduitLineItem) = GetLayoutList(elem)
        If listConduitItems IsNot Nothing Then
            ' Removes every stored entry that listItems.Contains reports as present. That test
            ' uses ConduitLineItem's own equality, not the Name comparison the other methods use.
            listConduitItems.RemoveAll(Function(i) listItems.Contains(i))
            ' Overwrites the property with what remains; an emptied list is stored as an empty
            ' JSON array.
            SetLayoutList(elem, listConduitItems)
        End If
    End Sub

    ''' <summary>
    ''' Finds every "桥架", "配管" or "电缆沟" element whose list holds an entry with conduitLine's Name.
    ''' It selects those elements in the active UI document and brings them into view.
    ''' </summary>
    Public Sub SelectLayoutElements(ByVal conduitLine As ConduitLineItem)
        Dim listElemIds As New List(Of ElementId)
        Dim listElements As IEnumerable(Of Element) = _
            (New FilteredElementCollector(_doc)).WhereElementIsNotElementType() _
            .Where(Function(e) CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("桥架") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("配管") OrElse CommInit.PropertyOperate.GetPropertyValue(e, "构件类型").Equals("电缆沟"))
        If listElements IsNot Nothing AndAlso listElements.Count > 0 Then
            For Each elem As Element In listElements
                Dim listConduitItems As List(Of ConduitLineItem) = GetLayoutList(elem)
                If listConduitItems IsNot Nothing AndAlso listConduitItems.Count > 0 Then
                    ' Matching is by Name only, so differing line counts or specifications do not
                    ' affect selection.
                    Dim exists As Boolean = listConduitItems.Exists(Function(l) l.Name.Equals(conduitLine.Name))
                    If exists Then
                        listElemIds.Add(elem.Id)
                    End If
                End If
            Next
        End If
        ' The selection is always replaced, so no match clears it. The view changes only when at
        ' least one element was found.
        RevitData.Revit.UIDoc.Selection.SetElementIds(listElemIds)
        If listElemIds.Count > 0 Then
            RevitData.Revit.UIDoc.ShowElements(listElemIds)
        End If
    End Sub
End Class
