' Revit external command that logs its start and, unless a TransformRebarForm is already open,
' passes the command data to TransformRebarClass.init. It returns Succeeded in both cases and
' shows no window itself.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class TransformRebarCmd
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        LogTextClass.WriteLogText("开始《变换钢筋起点-构件》")
        If TransformRebarForm.IsOpen Then
            Return Result.Succeeded
        End If
        TransformRebarClass.init(commandData)

        Return Result.Succeeded
    End Function
End Class
