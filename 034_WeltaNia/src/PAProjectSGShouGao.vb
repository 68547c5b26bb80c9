' Two Revit external commands open the same ShouGaoForm dialog and differ only in the issl value
' they set on it, True or False. Each first calls Init.InitAreaNum, and runs only if
' WELSAVIOLockClass.CheckDog passes. It then stores the active UI document in m_uidoc and shows
' the form modally.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class OutPutShouGaoCommand
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Init.InitAreaNum()
        ' Returning Failed here skips the dialog entirely and leaves message unset.
        If Not WELSAVIOLockClass.CheckDog() Then
            Return Result.Failed
        End If
        m_uidoc = commandData.Application.ActiveUIDocument
        ' ShowDialog blocks until the form closes, and Using disposes it afterward. The command
        ' reports Succeeded whatever the user did in the form.
        Using da As ShouGaoForm = New ShouGaoForm()
            da.issl = True
            da.ShowDialog()
        End Using
        Return Result.Succeeded
    End Function
End Class

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class OutPutShouGao17Command
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Init.InitAreaNum()
        If Not WELSAVIOLockClass.CheckDog() Then
            Return Result.Failed
        End If
        m_uidoc = commandData.Application.ActiveUIDocument
        Using da As ShouGaoForm = New ShouGaoForm()
            da.issl = False
            da.ShowDialog()
        End Using
        Return Result.Succeeded
    End Function
End Class
