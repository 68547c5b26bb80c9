Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Needs no licence key. It queues the built-in CAD import command, which runs after this command
''' returns.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class ImportCADClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim mId As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ImportCAD)

        ' When the command cannot be posted in the current state, the user is told and the command
        ' fails.
        If commandData.Application.CanPostCommand(mId) = False Then
            Call MsgBox("无法进行这项操作！", MsgBoxStyle.OkOnly, "错误：")
            Return Result.Failed
        Else
            commandData.Application.PostCommand(mId)
            Return Result.Succeeded
        End If
    End Function
End Class
