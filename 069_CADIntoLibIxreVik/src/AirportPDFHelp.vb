' Starts the help PDF kept in a PDF folder beside the add-in assembly; any exception, such as a
' missing file, is shown in a message box and the command still returns Succeeded.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class AirportPDFHelp
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Try
            ' GetDirectoryName drops the trailing separator, so one is appended before the
            ' relative path.
            Dim sPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\"
            sPath += "PDF\机场道面软件.pdf"
            System.Diagnostics.Process.Start(sPath)
        Catch ex As Exception
            MsgBox(ex.Message, , "提示")
        End Try
        Return Result.Succeeded
    End Function
End Class
