' After the licence check, logs the command name and opens properForm1 modally on the active
' document with IsJz set to True, which is the only difference from NewProperty.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class JzNewProperty
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("===============================>构件构造属性")
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim proper = New properForm1
        proper.IsJz = True
        proper.doc = doc
        ' ShowDialog blocks until the form closes, so Succeeded is returned only afterwards,
        ' whatever the user did in the form.
        proper.ShowDialog()
        Return Result.Succeeded
    End Function
End Class
