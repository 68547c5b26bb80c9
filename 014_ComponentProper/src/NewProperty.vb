' Opens properForm1 modally on the active document once CheckDog passes, leaving IsJz unset, which
' is what separates it from JzNewProperty.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class NewProperty
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Here the work sits inside the Then branch and the Else returns Failed, the reverse of
        ' the layout used by the other commands.
        If WELSAVIOLockClass.CheckDog() Then
            LogTextClass.WriteLogText("===============================>构件构造属性")
            Dim doc As Document = commandData.Application.ActiveUIDocument.Document
            Dim proper = New properForm1
            proper.doc = doc
            proper.ShowDialog()
        Else
            Return Result.Failed
        End If
        Return Result.Succeeded
    End Function
End Class
