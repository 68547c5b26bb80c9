' An external command that only runs the CheckDog licence check, returning Failed if it fails and
' Succeeded otherwise, with no other work on the model or UI.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ItemEditClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If

        Return Result.Succeeded
    End Function
End Class
