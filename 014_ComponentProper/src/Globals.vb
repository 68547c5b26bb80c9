' Holds the add-in's display name and the dockable pane ids, which the shared constructor builds
' once from a fixed GUID before any member of the class is first used.
Imports Autodesk.Revit.UI

Public Class Globals
    Public Const ApplicationName As String = "构件显隐"
    ''' <summary>
    ''' dockableClass.SetWindowVisibility uses this id to look up the pane it shows or hides.
    ''' </summary>
    Public Shared sm_UserDockablePaneId As DockablePaneId
    Public Shared sm_ViewDockablePaneId As DockablePaneId
    Shared Sub New()
        sm_UserDockablePaneId = New DockablePaneId(New Guid("12EDB5A5-30E6-4FD8-BFE6-DC5FBB2E15AF"))
        sm_ViewDockablePaneId = New DockablePaneId(New Guid("12EDB5A5-30E6-4FD8-BFE6-DC5FBB2E15AF"))
    End Sub
End Class
