' After the licence check, logs its name and shows ProperZDYFrm as a modal dialog with no flags
' set, returning Succeeded once it closes; JzPropertyClass is the variant that sets IsJz.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CommonLib
Imports Func
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class PropertyClass
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("===============================>自定义属性")
        Dim propertyDB As New ProperZDYFrm
        propertyDB.ShowDialog()
        Return Result.Succeeded
    End Function
End Class
