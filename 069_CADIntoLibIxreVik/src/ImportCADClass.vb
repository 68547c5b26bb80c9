' Posts the built-in Revit Import CAD command. It first checks with CanPostCommand that the
' command can be posted, and shows an error dialog and returns Failed if not. Unlike the other
' commands, it runs no init or plan-view check.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports FuncIxreVik
Imports AxisChangeLib
Imports Autodesk.Revit.DB.Architecture

<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class ImportCADClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' LookupPostableCommandId turns the PostableCommand.ImportCAD value into an id that
        ' PostCommand accepts.
        Dim RevitCommandId As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ImportCAD)
        Dim options As DWGImportOptions = New DWGImportOptions

        If commandData.Application.CanPostCommand(RevitCommandId) = False Then
            TaskDialog.Show("错误：", "无法进行这项操作！")
            Return Autodesk.Revit.UI.Result.Failed
        End If

        Try
            ' PostCommand queues the command, and Revit runs it after this external command
            ' returns. Any exception here is swallowed and Succeeded is still returned.
            commandData.Application.PostCommand(RevitCommandId)
        Catch ex As Exception

        End Try
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
