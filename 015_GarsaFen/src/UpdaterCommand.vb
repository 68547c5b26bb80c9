' Keeps room decoration elements in step with their rooms during editing, and switches several
' dynamic model updaters on and off. RoomUpdater reads, for each modified room, a
' semicolon-separated list of element ids from its "装饰ID集合" property and compares a stored "面积"
' value with the room's current area. When the area has dropped to about zero it deletes the
' listed elements; when the area has changed it asks the user whether to delete them and then
' records the new area. UpdaterCommand holds Start and End routines in pairs: a Start registers an
' updater and attaches its filters and change triggers, and the matching End removes the triggers
' and unregisters the same updater id.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical

''' <summary>
''' Dynamic model updater for rooms. Revit runs Execute inside the transaction that triggered it, so
''' its deletions and property writes become part of the user's own edit.
''' </summary>
Public Class RoomUpdater
    Implements IUpdater


    ''' <summary>
    ''' These are shared, so each construction overwrites them. The GUID is fixed, so the UpdaterId
    ''' depends only on the AddInId passed in; the fresh instance built in RoomUpdaterEnd therefore
    ''' yields the id that RoomUpdaterStart registered.
    ''' </summary>
    Private Shared m_appId As AddInId
    Private Shared m_updaterId As UpdaterId

    ''' <summary>
    ''' Public flag set from outside this class. While it is True, Execute stops after the zero-area
    ''' check, so the area comparison, the dialog and the area recording are all skipped.
    ''' </summary>
    Public Shared m_bNewDreateForRoom As Boolean = False


    Sub New(ByVal id As AddInId)
        m_appId = id
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-97C1-D1B4EB593EFF"))
    End Sub

    Public Sub Execute(ByVal data As UpdaterData) Implements IUpdater.Execute
        ' Only modified ids are acted on.
        Dim doc As Document = data.GetDocument
        'Revit 修改
        If data.GetModifiedElementIds.Count <> 0 Then
            ' An exception on one element rolls back that element's changes, and the loop goes
            ' on with the remaining ids in this batch.
            For Each id As ElementId In data.GetModifiedElementIds
                ' Each room gets its own sub-transaction so that its deletions and property writes
                ' commit or roll back on their own.
                Dim st As New SubTransaction(doc)
                Try
                    st.Start()
                    Dim itemelement As Element = doc.GetElement(id)
                    ' A Nothing result means the room carries no decoration list, and the room is
                    ' skipped.
                    Dim strWallIDArray As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(itemelement, "装饰ID集合", doc)

                    If strWallIDArray Is Nothing Then
                        Continue For
                    End If

                    '与当前房间相关的RevitAPI装饰个数
                    Dim wallOptNumber As Integer = 0

                    ' For example, "101;102;" splits into "101", "102" and "". The empty entry is
                    ' skipped. A non-numeric entry makes CInt throw, and the Catch below handles
                    ' it.
                    Dim wallIDArray As String() = strWallIDArray.Split(";")
                    For Each strWallID As String In wallIDArray
                        If strWallID = "" Then
                            Continue For
                        End If
                        Dim elementid As ElementId = New ElementId(CInt(strWallID))
                        Dim wallElem As Element = doc.GetElement(elementid)
                        If wallElem IsNot Nothing Then
                            wallOptNumber = wallOptNumber + 1
                        End If
                    Next

                    ' The count is zero when the list is empty or none of its ids still resolve to
                    ' an element. In that case the room has nothing left to maintain.
                    If wallOptNumber = 0 Then
                        Continue For
                    End If

                    ' The ROOM_AREA value is in Revit internal units, and anything under 0.0001
                    ' counts as no area. The listed elements are deleted, the list is cleared and
                    ' the area is set to "0", so later events for this room stop at the empty-list
                    ' or "0" checks.
                    If itemelement.Parameter(BuiltInParameter.ROOM_AREA).AsDouble < 0.0001 Then

                        Dim RoomInfo As String() = strWallIDArray.Split(";")

                        For Each strRoomInfo As String In RoomInfo
                            If strRoomInfo = "" Then
                                Continue For
                            End If
                            Dim elementid As ElementId = New ElementId(CInt(strRoomInfo))
                            Dim flrEle As Element = doc.GetElement(elementid)
                            If flrEle IsNot Nothing Then
                                doc.Delete(elementid)
                            End If
                        Next


                        RevitLibIxreVik.RevitDBOClass.SetPropertyValue(itemelement, "装饰ID集合", "", doc)
                        RevitLibIxreVik.RevitDBOClass.SetPropertyValue(itemelement, "面积", "0", doc)
                        Continue For
                    End If

                    If m_bNewDreateForRoom = True Then
                        Continue For
                    End If

                    Dim StrArea As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(itemelement, "面积", doc)
                    ' Either a missing or an empty stored area skips the room. Because VB compares
                    ' Nothing as equal to "", neither case throws.
                    If StrArea Is Nothing Or StrArea = "" Then
                        Continue For
                    End If
                    ' "0" is the value written by the zero-area branch above, so such a room is
                    ' not compared again.
                    If StrArea = "0" Then
                        Continue For
                    End If

                    Dim dArea As Double = CDbl(StrArea)

                    ' Example: with stored "12.5" and a room area of 12.50004, the difference
                    ' 0.00004 is below the tolerance, so nothing happens. With an area of 13.2,
                    ' the dialog is shown.
                    If Math.Abs(dArea - CType(itemelement, Room).Area) < 0.0001 Then
                        Continue For
                    Else
                        Dim dlgresult As TaskDialogResult = CType(0, TaskDialogResult)
                        ' The dialog is modal and appears once for each changed room, while the
                        ' triggering transaction is still open.
                        dlgresult = TaskDialog.Show("提示", itemelement.Name & " 区域大小发生变化，是否删除房间装饰", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)

                        If dlgresult = TaskDialogResult.Yes Then
                            Dim RoomInfo As String() = strWallIDArray.Split(";")

                            For Each strRoomInfo As String In RoomInfo
                                If strRoomInfo = "" Then
                                    Continue For
                                End If
                                Dim elementid As ElementId = New ElementId(CInt(strRoomInfo))
                                Dim flrEle As Element = doc.GetElement(elementid)
                                If flrEle IsNot Nothing Then
                                    doc.Delete(elementid)
                                End If
                            Next
                        End If
                        ' This runs after either answer, so the stored area follows the room and
                        ' the same change does not prompt again. A No answer leaves the decoration
                        ' elements in place.
                        RevitLibIxreVik.RevitDBOClass.SetPropertyValue(itemelement, "面积", CType(itemelement, Room).Area.ToString, doc)
                    End If
                Catch ex As Exception
                    ' After RollBack, HasEnded is true, so the Finally block does not also commit.
                    If st.HasStarted() AndAlso Not st.HasEnded() Then
                        st.RollBack()
                    End If
                    TaskDialog.Show("提示", ex.Message)
                Finally
                    ' Finally also runs on the Continue For paths inside Try, so the
                    ' sub-transaction started for a skipped room is committed with no changes.
                    If st.HasStarted() AndAlso Not st.HasEnded() Then
                        st.Commit()
                    End If
                    st.Dispose()
                End Try
            Next
        End If


        If data.GetDeletedElementIds.Count <> 0 Then
            For Each id As ElementId In data.GetDeletedElementIds
                Dim itemele As Element = doc.GetElement(id)

            Next
        End If
    End Sub

    ''' <summary>
    ''' The registry uses this id to match registration, triggers and removal.
    ''' </summary>
    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "Room Updater"
    End Function

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "房间"
    End Function

    ''' <summary>
    ''' Revit groups updaters by change priority when ordering their execution. This one is placed
    ''' with the walls, floors, roofs and structure group.
    ''' </summary>
    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority

        Return ChangePriority.WallsFloorsRoofsStructure

    End Function

End Class


''' <summary>
''' A separate updater for text notes, with its own GUID so that it can be registered alongside
''' RoomUpdater. Unlike RoomUpdater, its id is held in instance fields.
''' </summary>
Public Class TextNoteUpdater

    Implements IUpdater

    Private m_appId As AddInId
    Private m_updaterId As UpdaterId

    Sub New(ByVal id As AddInId)
        m_appId = id
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-68C3-D1B4EB593EFF"))
    End Sub

    Public Sub Execute(ByVal data As UpdaterData) Implements IUpdater.Execute
        Dim doc As Document = data.GetDocument
        'Revit 修改
        If data.GetModifiedElementIds.Count <> 0 Then
            For Each id As ElementId In data.GetModifiedElementIds
                Dim itemelement As Element = doc.GetElement(id)
                Dim eleypeid As ElementId = itemelement.GetTypeId
                Dim eletype As Element = doc.GetElement(eleypeid)
            Next
        End If
    End Sub
    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "TextNote Updater ."
    End Function

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "文字"
    End Function

    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority

        Return ChangePriority.FreeStandingComponents
    End Function

End Class

''' <summary>
''' Shared routines only. The caller passes the add-in id, from which each updater id is built.
''' </summary>
Public Class UpdaterCommand
    ''' <summary>
    ''' Registers ElementUpdater as non-optional (False). It then fires when a family instance,
    ''' footprint roof, wall or floor is added or changes geometry.
    ''' </summary>
    Public Shared Sub AutoUnJoinStart(ByVal Id As AddInId)
        Dim updater = New ElementUpdater(Id)
        UpdaterRegistry.RegisterUpdater(updater, False)

        Dim flFilter = New ElementClassFilter(GetType(FamilyInstance))
        Dim roofFilter = New ElementClassFilter(GetType(FootPrintRoof))
        Dim WallFilter = New ElementClassFilter(GetType(Wall))
        Dim FloorFilter = New ElementClassFilter(GetType(Floor))

        Dim filterList = New List(Of ElementFilter)()
        filterList.Add(flFilter)
        filterList.Add(roofFilter)
        filterList.Add(WallFilter)
        filterList.Add(FloorFilter)

        Dim filter = New LogicalOrFilter(filterList)

        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, filter, Element.GetChangeTypeElementAddition)
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, filter, Element.GetChangeTypeGeometry)

    End Sub

    '窗是族实例
    '屋顶是必须用FootPrintRoof，不然没有Geometry更新时间,这是样板修改时出发的时间，就是暂停断开的时候。

    Public Shared Sub AutoUnJoinEnd(ByVal Id As AddInId)
        ' A new instance is built only to obtain the id for the registry calls.
        Dim updater = New ElementUpdater(Id)
        UpdaterRegistry.RemoveAllTriggers(updater.GetUpdaterId)
        ' Unregistering is skipped when the id is not registered.
        If UpdaterRegistry.IsUpdaterRegistered(updater.GetUpdaterId) Then
            UpdaterRegistry.UnregisterUpdater(updater.GetUpdaterId)
        End If
    End Sub


    Public Shared Sub ParamUpdaterStart(ByVal Id As AddInId)

        ' This updater has the widest trigger set in this class. The element classes are combined
        ' with OR, and separate triggers cover addition, level deletion and specific parameter
        ' changes.
        Dim updater = New ElementParameterUpdater(Id)
        UpdaterRegistry.RegisterUpdater(updater, False)

        Dim flFilter = New ElementClassFilter(GetType(FamilyInstance))
        Dim roofFilter = New ElementClassFilter(GetType(FootPrintRoof))
        Dim WallFilter = New ElementClassFilter(GetType(Wall))
        Dim FloorFilter = New ElementClassFilter(GetType(Floor))
        Dim stairFilter = New ElementClassFilter(GetType(Stairs))
        ' Stairs are matched both by class and by the OST_Stairs category. Under the OR filter, an
        ' element that passes either test qualifies.
        Dim stairFilter1 = New ElementCategoryFilter(BuiltInCategory.OST_Stairs)
        Dim symbolFilter = New ElementClassFilter(GetType(FamilySymbol))
        Dim levelFilter = New ElementClassFilter(GetType(Level))

        Dim WallSweepFilter = New ElementClassFilter(GetType(WallSweep))
        Dim railingFilter = New ElementClassFilter(GetType(Railing))

        Dim PipeFilter = New ElementClassFilter(GetType(Pipe)) '管道
        Dim ConduitFilter = New ElementClassFilter(GetType(Conduit)) '电气线管,电线

        Dim FlexPipeFilter = New ElementClassFilter(GetType(FlexPipe))



        Dim DuctFilter = New ElementClassFilter(GetType(Duct))
        Dim FlexDuctFilter = New ElementClassFilter(GetType(FlexDuct))

        Dim CableFliter = New ElementClassFilter(GetType(CableTray))

        Dim GroupFilter = New ElementClassFilter(GetType(Group))

        Dim filterList = New List(Of ElementFilter)()
        filterList.Add(flFilter)
        filterList.Add(roofFilter)
        filterList.Add(WallFilter)
        filterList.Add(FloorFilter)
        filterList.Add(stairFilter)
        filterList.Add(stairFilter1)
        filterList.Add(symbolFilter)
        filterList.Add(levelFilter)

        filterList.Add(WallSweepFilter)
        filterList.Add(railingFilter)

        filterList.Add(PipeFilter)
        filterList.Add(ConduitFilter)

        filterList.Add(FlexPipeFilter)

        filterList.Add(DuctFilter)
        filterList.Add(FlexDuctFilter)
        filterList.Add(CableFliter)
        filterList.Add(GroupFilter)


        ' An element matches when any filter in the list matches it.
        Dim filter = New LogicalOrFilter(filterList)

        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, filter, Element.GetChangeTypeElementAddition)
        ' Deletion fires only for levels, not for the whole filter.
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, levelFilter, Element.GetChangeTypeElementDeletion)
        ' A change of design option on any filtered element fires the updater.
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, filter, Element.GetChangeTypeParameter(New ElementId(BuiltInParameter.DESIGN_OPTION_ID)))

        ' These two numeric ids are cast to BuiltInParameter and watched on levels only.
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, levelFilter, Element.GetChangeTypeParameter(New ElementId(CType(-1007111, BuiltInParameter))))
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, levelFilter, Element.GetChangeTypeParameter(New ElementId(CType(-1007102, BuiltInParameter))))

    End Sub

    Public Shared Sub ParamUpdaterEnd(ByVal Id As AddInId)
        Dim updater = New ElementParameterUpdater(Id)
        UpdaterRegistry.RemoveAllTriggers(updater.GetUpdaterId)
        ' This unregisters without checking registration first, unlike AutoUnJoinEnd, so it
        ' belongs after ParamUpdaterStart.
        UpdaterRegistry.UnregisterUpdater(updater.GetUpdaterId)
    End Sub


    Public Shared Sub RoomUpdaterStart(ByVal Id As AddInId)

        ' Registered as non-optional. The three triggers below all use the room category filter.
        Dim updater = New RoomUpdater(Id)
        UpdaterRegistry.RegisterUpdater(updater, False)

        Dim Oscategory_RoomFilter = New ElementCategoryFilter(BuiltInCategory.OST_Rooms)
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, Oscategory_RoomFilter, Element.GetChangeTypeAny)

        '更新装饰参数:面积
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, Oscategory_RoomFilter, Element.GetChangeTypeParameter(New ElementId(BuiltInParameter.ROOM_AREA)))

        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, Oscategory_RoomFilter, Element.GetChangeTypeElementDeletion)
    End Sub

    Public Shared Sub RoomUpdaterEnd(ByVal Id As AddInId)
        Dim updater = New RoomUpdater(Id)
        UpdaterRegistry.RemoveAllTriggers(updater.GetUpdaterId)
        ' This unregisters without checking registration first, so it belongs after
        ' RoomUpdaterStart.
        UpdaterRegistry.UnregisterUpdater(updater.GetUpdaterId)
    End Sub

    Public Shared Sub TextUpdaterStart(ByVal Id As AddInId)

        Dim updater = New TextNoteUpdater(Id)
        UpdaterRegistry.RegisterUpdater(updater, False)

        Dim OscategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_TextNotes)
        ' Any change to a text note fires TextNoteUpdater.
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, OscategoryFilter, Element.GetChangeTypeAny)
    End Sub

    Public Shared Sub TextUpdaterEnd(ByVal Id As AddInId)
        Dim updater = New TextNoteUpdater(Id)
        UpdaterRegistry.RemoveAllTriggers(updater.GetUpdaterId)
        ' This unregisters without checking registration first, so it belongs after
        ' TextUpdaterStart.
        UpdaterRegistry.UnregisterUpdater(updater.GetUpdaterId)
    End Sub

    Public Shared Sub LineUpdaterStart(ByVal Id As AddInId)

    End Sub

    Public Shared Sub LineUpdaterEnd(ByVal Id As AddInId)

    End Sub
End Class
