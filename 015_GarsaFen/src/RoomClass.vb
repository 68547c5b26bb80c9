' Room utilities over the Revit API: interactive room picking, grouping rooms by name, flattening
' boundaries into curves, and finding rooms through their tags or their level. None of the methods
' modifies the document, and PickRooms' result can be passed straight to ExtractRoomName.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class RoomClass
    Public Function PickRooms(ByVal doc As Document, ByVal uiApp As UIApplication) As List(Of Room)
        Dim listRoom As New List(Of Room)
        Dim listRef As New List(Of Reference)
        ' PickObjects throws when the user cancels. Any exception here returns the empty list
        ' instead.
        Try
            listRef = uiApp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New ComponentFunctionLib.RoomSelectFilter, "选择房间")
        Catch ex As Exception
            Return listRoom
        End Try
        Dim elem As Element = Nothing
        For Each elemRef As Reference In listRef
            elem = doc.GetElement(elemRef.ElementId)
            ' Each picked element is checked again so that only Room instances are returned,
            ' whatever the selection filter let through.
            If elem Is Nothing OrElse Not TypeOf (elem) Is Room Then
                Continue For
            Else
                listRoom.Add(elem)
            End If
        Next
        Return listRoom
    End Function

    ''' <summary>
    ''' The result is a Visual Basic Collection keyed by room name. Each item is a nested Collection
    ''' holding the rooms with that name.
    ''' </summary>
    Public Function ExtractRoomName(ByVal listRoom As List(Of Room)) As Collection
        Dim coll As New Collection
        If listRoom Is Nothing OrElse listRoom.Count = 0 Then
            Return coll
        End If
        Dim name = String.Empty
        Dim newColl As Collection = Nothing
        For Each rm As Room In listRoom
            name = rm.Parameter(BuiltInParameter.ROOM_NAME).AsString
            ' When the name parameter has no value, AsString gives Nothing, which Visual Basic
            ' treats as equal to String.Empty, so those rooms are skipped too.
            If name = String.Empty Then
                Continue For
            End If
            ' Collection keys are case-insensitive, so rooms named "Kitchen" and "kitchen" go into
            ' the same group.
            If coll.Contains(name) Then
                '获取分类好的房间collection
                newColl = coll(name)
            Else
                newColl = New Collection
                coll.Add(newColl, name)
            End If
            newColl.Add(rm)
        Next
        Return coll
    End Function

    ''' <summary>
    ''' 获取房间边界曲线
    ''' </summary>
    ''' <param name="room"></param>
    ''' <returns></returns>
    Public Function GetRoomBoundaryCurves(ByVal room As Room) As CurveArray
        ' Uses default boundary options. A room with no boundary loops, such as an unplaced room,
        ' yields Nothing rather than an empty array.
        Dim listListSegment As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(New SpatialElementBoundaryOptions)
        If listListSegment Is Nothing OrElse listListSegment.Count = 0 Then
            Return Nothing
        End If
        Dim curveArr As New CurveArray
        ' The outer loop and any inner loops are appended into one flat array, so loop boundaries
        ' cannot be recovered from the result.
        For Each listSegment As IList(Of BoundarySegment) In listListSegment
            If listSegment Is Nothing OrElse listSegment.Count = 0 Then
                Continue For
            End If
            For Each segment As BoundarySegment In listSegment
                curveArr.Append(segment.GetCurve())
            Next
        Next
        Return curveArr
    End Function
    ''' <summary>
    ''' 获取带标记的房间
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Function GetRoomWithTags(ByVal doc As Document) As List(Of Room)
        Dim tags = New FilteredElementCollector(doc).WherePasses(New RoomTagFilter()).ToElements()
        ' Rooms are taken from their tags without removing duplicates. A room with two tags
        ' appears twice, and untagged rooms are missing.
        Dim rooms = From elem In tags Let rTag = CType(elem, RoomTag) Where Not rTag Is Nothing AndAlso rTag.Room IsNot Nothing Select rTag.Room
        Dim listRoom As New List(Of Room)
        If rooms.Count > 0 Then
            For Each rm As Room In rooms
                listRoom.Add(rm)
            Next
        End If
        Return listRoom
    End Function
    ''' <summary>
    ''' 获取该楼层的所有房间
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="lvId"></param>
    ''' <returns></returns>
    Public Function GetLevelRooms(ByVal doc As Document, ByVal lvId As ElementId) As List(Of Element)
        ' Returns every element in the rooms category whose level is lvId.
        Dim flt As New FilteredElementCollector(doc)
        Dim lvFlt As New ElementLevelFilter(lvId)
        Return flt.OfCategory(BuiltInCategory.OST_Rooms).WherePasses(lvFlt).ToElements()
    End Function
End Class
