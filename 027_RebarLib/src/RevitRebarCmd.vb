' Defines four Revit external commands. Three of them call InitRebarFuncCommandData, return Failed
' when WELSAVIOLockClass.GJCheckDog is False, and then show a dockable pane looked up by a GUID
' string from WordTypeJJClass. Two of those three use the same GUID, so they open the same pane.
' GirderDelDJClass lets the user pick elements and deletes model groups. For a picked group whose
' conception type is not 多边形梁模块, it deletes the 多边形梁模块 groups that share its type name. For a
' 多边形梁模块 group, it first removes the group's entry from a linked loop group's id list and then
' deletes the group. All deletions happen together in one final transaction.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System
Imports LockClass
Imports RebarFunc
Imports RevitLib

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class RebarCKClass
    Implements IExternalCommand
    ''' <summary>
    ''' Opens no transaction. GetDockablePane resolves the pane registered with the application
    ''' under this id, and Show brings it up before the command returns Succeeded.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, _
                           ByRef message As String, _
                           ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        InitRebarFuncCommandData(commandData)
        ' Here the check runs after InitRebarFuncCommandData, whereas GirderDelDJClass checks
        ' before it.
        If WELSAVIOLockClass.GJCheckDog = False Then Return Result.Failed
        Dim dockableFrame As DockablePane = Nothing
        Dim paneId = New DockablePaneId(New Guid(WordTypeJJClass.RebarResultComChessboard))

        dockableFrame = _
            commandData.Application.GetDockablePane(paneId)
        dockableFrame.Show()
        Return Result.Succeeded
    End Function
End Class
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class RevitRebarDetailsCmd
    Implements IExternalCommand
    Public dlg As Revit_Rebar_ResultForm = New Revit_Rebar_ResultForm()

    Public Function Execute(ByVal commandData As ExternalCommandData, _
                           ByRef message As String, _
                           ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        InitRebarFuncCommandData(commandData)
        If WELSAVIOLockClass.GJCheckDog = False Then Return Result.Failed
        Dim dockableFrame As DockablePane = Nothing
        Dim paneId = New DockablePaneId(New Guid(WordTypeJJClass.G_RebarDetailsComChessboard))

        dockableFrame = _
            commandData.Application.GetDockablePane(paneId)
        dockableFrame.Show()
        Return Result.Succeeded
    End Function
End Class
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class RevitRebarTestCmd
    Implements IExternalCommand
    Public dlg As Revit_Rebar_ResultForm = New Revit_Rebar_ResultForm()

    Public Function Execute(ByVal commandData As ExternalCommandData, _
                           ByRef message As String, _
                           ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        InitRebarFuncCommandData(commandData)
        If WELSAVIOLockClass.GJCheckDog = False Then Return Result.Failed
        Dim dockableFrame As DockablePane = Nothing
        ' This uses the same pane GUID as RevitRebarDetailsCmd, so both commands show the same
        ' pane.
        Dim paneId = New DockablePaneId(New Guid(WordTypeJJClass.G_RebarDetailsComChessboard))

        dockableFrame = _
            commandData.Application.GetDockablePane(paneId)
        dockableFrame.Show()
        Return Result.Succeeded

    End Function
End Class
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class GirderDelDJClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, _
                           ByRef message As String, _
                           ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.GJCheckDog = False Then Return Result.Failed
        InitRebarFuncCommandData(commandData)
        Dim Document As Document = commandData.Application.ActiveUIDocument.Document
        Dim pickList As IList(Of Reference) = Nothing

        Try
            ' Any exception, including the user pressing Esc, ends the command as Cancelled before
            ' anything in the model changes.
            pickList = commandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "钢筋定位群组")
        Catch ex As Exception
            Return Result.Cancelled
        End Try

        Dim deleteListID As List(Of ElementId) = New List(Of ElementId)()
        Dim gdIDList As List(Of String) = New List(Of String)()
        ' Picked elements that are not groups are skipped. Each remaining group takes one of two
        ' branches, chosen by its DBPZ_ConceptionTypeName value.
        For i As Integer = 0 To pickList.Count - 1
            Dim groupOld As Element = Document.GetElement(pickList.Item(i).ElementId)
            If groupOld Is Nothing Then
                Continue For
            End If
            Dim group As Group = TryCast(groupOld, Group)
            If group Is Nothing Then
                Continue For
            End If
            Dim [Structure] As String = RevitDBOClass.GetPropertyValue(group, DBPZ_ConceptionTypeName, m_doc)
            If Not [Structure] = "多边形梁模块" Then
                If group.Parameter(BuiltInParameter.TYPE_NAME) Is Nothing Then
                    Continue For
                End If
                Dim deleteGroupName As String = group.Parameter(BuiltInParameter.TYPE_NAME).AsString
                ' The collector runs again for every picked group. A match needs the exact group
                ' name and must itself be a 多边形梁模块 group, so the picked group, which is not one,
                ' is never queued by this branch.
                Dim groupList As List(Of Element) = New FilteredElementCollector(Document).OfCategory(BuiltInCategory.OST_IOSModelGroups).ToList
                For d As Integer = 0 To groupList.Count - 1
                    If groupList.Item(d).Name = deleteGroupName Then
                        If RevitDBOClass.GetPropertyValue(groupList.Item(d), DBPZ_ConceptionTypeName, m_doc) = ("多边形梁模块") Then

                            deleteListID.Add(groupList.Item(d).Id)
                        End If
                    End If
                Next
            Else
                ' DBPZ_LoopsNumberName holds the loop group's integer id; for example, "12345"
                ' becomes ElementId(12345). A non-numeric value makes CInt throw before this
                ' group's transaction opens.
                Dim losN As Integer = CInt(RevitDBOClass.GetPropertyValue(group, DBPZ_LoopsNumberName, m_doc))
                Dim gid As String = RevitDBOClass.GetPropertyValue(group, DBPZ_GDLDZQID, m_doc)
                Dim LoopGroup As Element = m_doc.GetElement(New ElementId(losN))
                ' Each module group gets its own transaction, so edits made for earlier groups
                ' stay committed if a later group or the final delete fails.
                Dim tr As Transaction = New Transaction(Document, WordTypeJJClass.TransactionComponment)
                Try
                    tr.Start()
                    Dim idAll As String = RevitDBOClass.GetPropertyValue(LoopGroup, DBPZ_BeamGroupModelOID, m_doc)
                    Dim newID As String = idAll
                    Dim delID As String = gid & ("@" & group.Id.ToString())
                    ' Entries in this list are comma-separated "gid@groupId" items. Only whole
                    ' entries equal to delID are dropped, so no empty slot is left: "A@5,B@7"
                    ' minus "A@5" becomes "B@7".
                    Dim idParts As List(Of String) = New List(Of String)(newID.Split(","c))
                    idParts.RemoveAll(Function(s) s = delID)
                    newID = String.Join(",", idParts)
                    RevitDBOClass.SetPropertyValue(LoopGroup, DBPZ_BeamGroupModelOID, newID, Document)

                    tr.Commit()
                Catch
                    ' Only a transaction that is still open is rolled back, and the exception is
                    ' then rethrown so the command ends with it.
                    If tr.GetStatus() = TransactionStatus.Started Then tr.RollBack()
                    Throw
                End Try
                ' The group is queued for deletion only after its entry has been removed from the
                ' loop group's list.
                deleteListID.Add(group.Id)
            End If

        Next

        Dim tr1 = New Transaction(Document, WordTypeJJClass.TransactionComponment)
        Try
            tr1.Start()
            ' All queued ids from both branches are deleted in one call, inside a single
            ' transaction that rolls back if Delete throws.
            Document.Delete(deleteListID)
            tr1.Commit()
        Catch
            If tr1.GetStatus() = TransactionStatus.Started Then tr1.RollBack()
            Throw
        End Try

        Return Result.Succeeded
    End Function


End Class
