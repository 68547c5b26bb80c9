' Follows the same flow as NewFormProj (log, set doc to the active document, call ProjectSetting),
' but the gate is GJCheckDog instead of CheckDog.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)> _
Public Class NewFormProj2
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' A False from GJCheckDog ends the command with Failed before the document is read.
        If WELSAVIOLockClass.GJCheckDog() Then
        Else
            Return Result.Failed
        End If

        LogTextClass.WriteLogText("===============================>工程设置")
        Dim uidoc As UIApplication = commandData.Application
        doc = uidoc.ActiveUIDocument.Document
        ProjectSetting()
        Return Result.Succeeded
    End Function
End Class
