' Revit external command that opens UserProbLib.Form1 as a modeless window, passing a new
' PeltaTia.WindowsHandler as its owner. Any exception raised while creating or showing the window
' is reported in a message box, and the command still returns Succeeded.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class UserProbClass
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Try
            Dim previewForm = New UserProbLib.Form1()
            previewForm.Show(New PeltaTia.WindowsHandler())
        Catch ex As Exception
            MsgBox(ex.Message, , "提示")
        End Try
        Return Result.Succeeded
    End Function


End Class
