' Gated by CheckDog, then logs, sets doc to the active document and calls ProjectGdSetting rather
' than the ProjectSetting used by NewFormProj.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)> _
Public Class NewGDFormProj
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("===============================>工程设置")
        Dim uidoc As UIApplication = commandData.Application
        ' doc is not declared in this class; it is set to the active document before
        ' ProjectGdSetting is called.
        doc = uidoc.ActiveUIDocument.Document
        ProjectGdSetting()
        Return Result.Succeeded
    End Function

End Class
