' A licence-checked command that logs its name, stores the active document in doc and then runs
' ProjectSetting.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)> _
Public Class NewFormProj
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("===============================>工程设置")
        Dim uidoc As UIApplication = commandData.Application
        ' doc is not declared in this class; it is assigned here before ProjectSetting runs, so a
        ' failed licence check leaves it untouched.
        doc = uidoc.ActiveUIDocument.Document
        ProjectSetting()
        Return Result.Succeeded
    End Function
End Class
