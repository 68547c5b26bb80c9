' Creates and removes independent tags in the active view of the document referred to as doc, for
' element categories given by Chinese type names. CreateIndependentTag runs inside one
' transaction. In create mode it collects the elements to tag, either given or found per type on a
' level chosen from the active view, resolves a tag family type through GetTagName and GetTagType,
' and places each tag via CreateTag. In remove mode it deletes the tags GetTagList finds. Lookups
' run in sub-transactions that are rolled back, which undoes their reveal-hidden-mode change; tag
' creation commits its own sub-transaction, and all of these need the open transaction
' CreateIndependentTag supplies.
Imports Autodesk.Revit.UI
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports GraphicsMathLib
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports CadLib

Public Class TagCreateClass

    ''' <summary>
    ''' 创建独立标记
    ''' </summary>
    Public Shared Sub CreateIndependentTag(ByVal isCheck As Boolean, ByVal typeNames As List(Of String), Optional ByVal createElemNameList As List(Of ElementId) = Nothing, Optional ByVal elems As List(Of Element) = Nothing)
        ' isCheck True creates tags and False deletes existing ones. createElemNameList, when
        ' given, tracks the element ids tagged by this routine: ids are added on creation and
        ' removed on deletion.
        Dim mt As New Transaction(doc, "Create tags")
        Try
            mt.Start()
            '定义Tag构件列表
            Dim tagElemList As New List(Of Element)
            If isCheck Then
                If Not elems Is Nothing AndAlso elems.Count > 0 Then
                    tagElemList = elems
                Else
                    '获取tag构件类型和实例
                    GetTagTypeAndIntance(typeNames, tagElemList)
                End If

            Else
                '获取已新建的Tag
                tagElemList = GetTagList(typeNames)
            End If
            ' With elems supplied, the same list is tagged once for each entry in typeNames, each
            ' time with that entry's tag type. Without elems, elements are re-collected per type,
            ' so each tag type is applied only to its own type's elements.
            For Each tagTypeName As String In typeNames
                If isCheck Then
                    '获取标记名称
                    Dim catDic As Dictionary(Of String, BuiltInCategory) = GetTagName(tagTypeName)
                    Dim tagCat As BuiltInCategory = catDic.Values.First
                    Dim tagName As String = catDic.Keys.First
                    '获取标记族类型
                    Dim collector = New FilteredElementCollector(doc)
                    collector.OfCategory(tagCat).OfClass(GetType(FamilySymbol))
                    Dim tagType As FamilySymbol = Nothing

                    ' tagType can be Nothing, in which case CreateTag keeps the type Revit
                    ' assigned by category.
                    tagType = GetTagType(tagCat, tagName)

                    Dim typeElemList As List(Of Element) = tagElemList
                    If elems Is Nothing OrElse elems.Count = 0 Then
                        typeElemList = New List(Of Element)
                        GetTagTypeAndIntance(New List(Of String) From {tagTypeName}, typeElemList)
                    End If
                    For Each elem As Element In typeElemList                    '依次创建Tag
                        ' The Contains check keeps each id at most once, even when an element is
                        ' tagged again.
                        If Not createElemNameList Is Nothing AndAlso Not createElemNameList.Contains(elem.Id) Then createElemNameList.Add(elem.Id)
                        Dim tag As IndependentTag = CreateTag(elem, tagType)
                    Next
                Else
                    ' The first pass deletes every tag GetTagList found for all type names, so
                    ' later passes meet an empty list and leave here; Exit Sub still runs the
                    ' Finally commit.
                    If tagElemList Is Nothing OrElse tagElemList.Count = 0 Then Exit Sub
                    ' Walking backwards lets RemoveAt shrink the list without shifting entries not
                    ' yet visited.
                    For i As Integer = tagElemList.Count - 1 To 0 Step -1
                        ' The tagged element is resolved before the tag is deleted, because its id
                        ' is read from the tag itself.
                        Dim ele As Element = doc.GetElement(RevitVersionClass.TaggedLoaclElementid(tagElemList(i)))
                        Dim tagId As ElementId = tagElemList(i).Id
                        doc.Delete(tagId)                           '删除该tag
                        tagElemList.RemoveAt(i)
                        If Not createElemNameList Is Nothing AndAlso createElemNameList.Contains(ele.Id) Then createElemNameList.Remove(ele.Id)
                    Next
                End If
            Next
        Catch ex As Exception

        Finally
            ' Commit runs in Finally, so tags created or deleted before an exception are kept. The
            ' exception is caught with no further handling; an unlisted type name makes
            ' catDic.Values.First throw and ends the loop this way.
            mt.Commit()
        End Try

    End Sub

    ''' <summary>
    ''' 获取标记名称
    ''' </summary>
    Public Shared Function GetTagName(ByVal typeName As String) As Dictionary(Of String, BuiltInCategory)
        ' Returns a single-entry dictionary from tag family type name to tag category, or an empty
        ' one for any name not listed; callers take First of it, which throws on empty.
        Dim result As New Dictionary(Of String, BuiltInCategory)

        Select Case typeName
            Case "结构柱"
                result.Add("标记_框架柱", BuiltInCategory.OST_StructuralColumnTags)
            Case "建筑墙"
                result.Add("标记_建筑墙", BuiltInCategory.OST_WallTags)
            Case "结构墙"
                result.Add("标记_结构墙", BuiltInCategory.OST_WallTags)
            Case "结构框架"
                result.Add("标记_结构框架", BuiltInCategory.OST_StructuralFramingTags)
            Case "楼板"
                result.Add("标记_楼板", BuiltInCategory.OST_FloorTags)
            Case "窗"
                result.Add("标记_窗", BuiltInCategory.OST_WindowTags)
            Case "门"
                result.Add("标记_门", BuiltInCategory.OST_DoorTags)
            Case "基础"
                result.Add("标记_基础", BuiltInCategory.OST_StructuralFoundationTags)
        End Select

        Return result

    End Function

    ''' <summary>
    ''' 获取tag构件类型和实例
    ''' </summary>
    Public Shared Sub GetTagTypeAndIntance(ByVal typeNames As List(Of String), ByRef elementList As List(Of Element))
        ' The sub-transaction only scopes EnableRevealHiddenMode: rolling it back in Finally
        ' restores the view, while elements already appended to elementList remain. elementList is
        ' appended to and never cleared, and any exception ends collection early without being
        ' reported.
        Dim mst As New SubTransaction(doc)
        Try
            mst.Start()
            '获取Tag构件实例
            doc.ActiveView.EnableRevealHiddenMode()            '显示隐藏对象
            For Each typeName As String In typeNames
                Dim typeLevel As Level
                ' Foundations use the first level from GetFloorLevels, framing uses the level
                ' after the view's level, and other types use GetFloorLevel of the view's level;
                ' GetElementClass.GetTypeEle then filters by that level id.
                If typeName = "基础" Then
                    Dim floorLevels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
                    typeLevel = floorLevels(0)
                ElseIf typeName = "结构框架" Then
                    typeLevel = RevitFloorClass.GetNextFloorLevel(doc, doc.ActiveView.GenLevel)
                Else
                    typeLevel = RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
                End If
                Dim typeEle As List(Of Element) = GetElementClass.GetTypeEle(typeName, typeLevel.Id)
                If typeEle Is Nothing Then Continue For
                elementList.AddRange(typeEle)
            Next

        Catch ex As Exception

        Finally
            mst.RollBack()
        End Try
    End Sub


    ''' <summary>
    ''' 获取标记族类型
    ''' </summary>
    Public Shared Function GetTagType(ByVal builtCate As BuiltInCategory, ByVal tagName As String) As FamilySymbol
        Dim tagType As FamilySymbol = Nothing
        Dim collector = New FilteredElementCollector(doc)
        collector.OfCategory(builtCate).OfClass(GetType(FamilySymbol))
        For Each f As FamilySymbol In collector.ToList
            ' When several symbols match by name, the last one enumerated wins.
            If f.Name = tagName Then tagType = f
        Next

        ' As a fallback, the family is fetched by name through RevitCPUClass.GetFamily and the
        ' first id from its symbol set is used; Nothing is returned if neither route yields a
        ' type.
        If tagType Is Nothing Then
            Dim cycf As Family = RevitCPUClass.GetFamily(Nothing, tagName)
            If Not cycf Is Nothing Then
                Dim symIds As ISet(Of ElementId) = cycf.GetFamilySymbolIds()
                If symIds.Count > 0 Then tagType = doc.GetElement(symIds.First)
            End If
        End If
        Return tagType
    End Function

    ''' <summary>
    ''' 获取已新建的Tag
    ''' </summary>
    Public Shared Function GetTagList(ByVal typeNames As List(Of String)) As List(Of Element)
        Dim collector As FilteredElementCollector = Nothing
        Dim elementList As New List(Of Element)
        Dim mst As New SubTransaction(doc)
        Try
            mst.Start()
            '获取隐藏对象
            doc.ActiveView.EnableRevealHiddenMode()
            For Each typeName As String In typeNames
                Dim catDic As Dictionary(Of String, BuiltInCategory) = GetTagName(typeName)
                Dim tagCat As BuiltInCategory = catDic.Values.First
                ' Only tags visible in the active view are collected, filtered to the category
                ' mapped from the type name.
                collector = New FilteredElementCollector(doc, doc.ActiveView.Id)
                collector.OfClass(GetType(IndependentTag)).OfCategory(tagCat)

                If collector Is Nothing Then Continue For
                Dim elemLevel As Level
                ' Level selection matches GetTagTypeAndIntance, except that other types compare
                ' against the view's own level directly rather than GetFloorLevel of it.
                If typeName = "基础" Then
                    Dim floorLevels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
                    elemLevel = floorLevels(0)
                ElseIf typeName = "结构框架" Then
                    elemLevel = RevitFloorClass.GetNextFloorLevel(doc, doc.ActiveView.GenLevel)
                Else
                    elemLevel = doc.ActiveView.GenLevel
                End If
                Dim collector1 As New FilteredElementCollector(doc)
                Dim originalLevelList As List(Of Element) = collector1.OfClass(GetType(Level)).ToElements.ToList
                Dim tagList = collector.ToElements
                For Each tag As Element In tagList
                    Dim tagged As Element = doc.GetElement(RevitVersionClass.TaggedLoaclElementid(tag))  '获取已标记构件

                    ' A tag is kept only when its tagged element's floor level, looked up against
                    ' all levels in the document, has the same integer id as the target level;
                    ' tags whose element has no resolvable level are skipped.
                    Dim taggedLevel As Element = RevitFloorClass.GetElemFloorLevel(doc, tagged, originalLevelList)
                    If taggedLevel Is Nothing OrElse taggedLevel.Id.IntegerValue <> elemLevel.Id.IntegerValue Then
                        Continue For
                    End If
                    elementList.Add(tag)
                Next
            Next

        Catch ex As Exception

        Finally
            ' Rolling back undoes the reveal-hidden change; the collected tags are returned
            ' regardless, and the list stays short or empty if an exception cut the loop off.
            mst.RollBack()
        End Try
        Return elementList
    End Function


    ''' <summary>
    ''' 创建标记
    ''' </summary>
    Public Shared Function CreateTag(ByVal elem As Element, ByVal tagType As FamilySymbol) As IndependentTag
        Dim newTag As IndependentTag = Nothing
        Dim elemLocation As XYZ = Nothing

        Dim elemWidth As Double
        Dim elemHeight As Double

        ' For point-based elements, the tag starts at the centre of the element's bounding box on
        ' Z = 0, and its head is then shifted relative to both boxes.
        If TypeOf elem.Location Is LocationPoint Then                                           '基于点的族实例
            Dim locationPt As LocationPoint = elem.Location
            Dim elemBox As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))

            elemWidth = Abs(elemBox.Max.X - elemBox.Min.X)
            elemHeight = Abs(elemBox.Max.Y - elemBox.Min.Y)
            elemLocation = New XYZ((elemBox.Max.X + elemBox.Min.X) / 2, (elemBox.Max.Y + elemBox.Min.Y) / 2, 0)

            newTag = IndependentTagCreate(doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, elemLocation)
            If newTag Is Nothing Then Return Nothing
            Dim headLocationOffset As Double
            Dim bounding As BoundingBoxXYZ = newTag.BoundingBox(doc.GetElement(newTag.OwnerViewId))
            If bounding Is Nothing Then
                Return newTag
            Else
                '单独处理门和窗的锚点
                If elem.Category.Id.IntegerValue = -2000023 OrElse elem.Category.Id.IntegerValue = -2000014 Then
                    headLocationOffset = elemHeight / 2
                Else
                    headLocationOffset = Abs(bounding.Max.Y - bounding.Min.Y + elemHeight) / 2
                End If
                ' Example: an element box of X 0..2 and Y 0..1 with a tag box of Min.X 0.5 and
                ' height 0.4 gives headOffsetX 1.5, so the tag's left edge lands on the element's
                ' right edge. The Y offset is (0.4 + 1) / 2 = 0.7, or only half the element depth
                ' (0.5) for the two category ids tested above.
                Dim headOffsetX As Double = Abs(elemBox.Max.X - bounding.Min.X)
                '设置tag的头部位置
                Dim locationPnt As New XYZ(newTag.TagHeadPosition.X + headOffsetX, newTag.TagHeadPosition.Y + headLocationOffset, newTag.TagHeadPosition.Z)
                newTag.TagHeadPosition = locationPnt
            End If
            '更改标记类型
            If Not tagType Is Nothing AndAlso newTag.GetTypeId <> tagType.Id Then
                newTag.ChangeTypeId(tagType.Id)
            End If
        ElseIf TypeOf elem.Location Is LocationCurve Then                                                       '基于线的族实例
            Dim locationCur As Curve = CType(elem.Location, LocationCurve).Curve
            Dim startPt As XYZ = locationCur.GetEndPoint(0)
            Dim endPt As XYZ = locationCur.GetEndPoint(1)
            Dim startGeoPt As New PointDouble(startPt.X * 304.8, startPt.Y * 304.8)
            Dim endGeoPt As New PointDouble(endPt.X * 304.8, endPt.Y * 304.8)
            ' Endpoints are scaled to millimetres for GetLineAngle; a line within 1 of 90 or 270
            ' in its result counts as vertical.
            Dim lineAngle As Double = ComponentMath.GetLineAngle(startGeoPt, endGeoPt)
            Dim locationPnt As New XYZ((startPt.X + endPt.X) / 2, (startPt.Y + endPt.Y) / 2, (startPt.Z + endPt.Z) / 2)

            ' eleHeight is the tag's offset from the curve midpoint, in feet: wall width plus 0.7,
            ' or the type's "b" parameter plus 0.5. Other element types leave it at 0.
            Dim eleHeight As Double
            If TypeOf elem Is Wall Then
                Dim wallElem As Wall = elem
                eleHeight = wallElem.Width + 0.7
            ElseIf TypeOf elem Is FamilyInstance Then
                eleHeight = RevitVersionClass.GetElemParameter(doc.GetElement(elem.GetTypeId), "b").AsDouble + 0.5
            End If

            ' Vertical lines get a vertical tag moved in −X; all other lines get a horizontal tag
            ' moved in +Y.
            If Abs(lineAngle - 90) < 1 OrElse Abs(lineAngle - 270) < 1 Then
                '获取pnt的中心点偏移
                Dim locationPnt1 As New XYZ(locationPnt.X - eleHeight, locationPnt.Y, locationPnt.Z)
                newTag = IndependentTagCreate(doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Vertical, locationPnt1)
            Else
                '获取pnt的中心点偏移
                Dim locationPnt1 As New XYZ(locationPnt.X, locationPnt.Y + eleHeight, locationPnt.Z)
                newTag = IndependentTagCreate(doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, locationPnt1)
            End If

            If newTag Is Nothing Then Return Nothing
            '更改标记类型
            If Not tagType Is Nothing AndAlso newTag.GetTypeId <> tagType.Id Then
                newTag.ChangeTypeId(tagType.Id)
            End If
        Else                                                                                                        '独立类型的族实例，如楼板
            ' Among elements with neither point nor curve location, only floors are tagged, at
            ' their bounding box centre; anything else returns Nothing.
            If TypeOf elem Is Floor Then
                Dim elemBox As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                elemLocation = New XYZ((elemBox.Max.X + elemBox.Min.X) / 2, (elemBox.Max.Y + elemBox.Min.Y) / 2, (elemBox.Max.Z + elemBox.Min.Z) / 2)
                newTag = IndependentTagCreate(doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, elemLocation)
                If newTag Is Nothing Then Return Nothing
                '更改标记类型
                If Not tagType Is Nothing AndAlso newTag.GetTypeId <> tagType.Id Then
                    newTag.ChangeTypeId(tagType.Id)
                End If
            End If

        End If
        Return newTag
    End Function

    ''' <summary>
    ''' 根据Reference，创建独立标记
    ''' </summary>
    ''' <param name="ownerDBView">标记所在的视图</param>
    ''' <param name="element">要标记的构件</param>
    ''' <param name="addLeader">添加指引线标志</param>
    ''' <param name="tagMode">标记模式</param>
    ''' <param name="tagOrientation">标记方向，分为水平标记和垂直标记</param>
    ''' <param name="pnt">标记的位置</param>
    Public Shared Function IndependentTagCreate(ByVal ownerDBView As Element, ByVal element As Element, ByVal addLeader As Boolean, ByVal tagMode As TagMode, ByVal tagOrientation As TagOrientation, ByVal pnt As XYZ) As IndependentTag
        Dim ownerView As View = Nothing
        ' ownerDBView must be a View; otherwise CType raises InvalidCastException before the
        ' sub-transaction starts.
        ownerView = CType(ownerDBView, View)

        Dim tag As IndependentTag = Nothing
        Dim subTrans As New SubTransaction(doc)
        Try
            subTrans.Start()
            Dim elemRef As New Reference(element)
            tag = RevitVersionClass.IndependentTagCreate(doc, ownerView.Id, elemRef, addLeader, tagMode, tagOrientation, pnt)
        Catch ex As Exception

        Finally
            ' A failed creation is caught and leaves tag as Nothing, which CreateTag checks; the
            ' sub-transaction is committed either way.
            subTrans.Commit()
        End Try

        Return tag
    End Function
End Class
