' Once the licence check passes, shows the dockable pane registered under
' Globals.sm_UserDockablePaneId. SetWindowVisibility shows the pane for True and hides it for
' False, and does nothing when GetDockablePane gives Nothing.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class dockableClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
            ' True is always passed here, so this command only ever shows the pane.
            SetWindowVisibility(commandData.Application, True)
        Else
            Return Result.Failed
        End If
        Return Result.Succeeded
    End Function

    Public Sub SetWindowVisibility(application As UIApplication, state As Boolean)
        Dim dockablePane As DockablePane = application.GetDockablePane(Globals.sm_UserDockablePaneId)

        ' If the lookup returns Nothing, the command still ends with Succeeded and no call is made
        ' on Nothing.
        If dockablePane IsNot Nothing Then
            If state Then
                dockablePane.Show()
            Else
                dockablePane.Hide()
            End If
        End If
    End Sub
End Class
