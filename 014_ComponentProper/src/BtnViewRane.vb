' An external command whose only step is the CheckDog licence check: it returns Failed when the
' check fails and Succeeded otherwise, without reading or changing the model.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class BtnViewRane
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If


        Return Result.Succeeded
    End Function
End Class
