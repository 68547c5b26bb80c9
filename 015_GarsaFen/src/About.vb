' Revit external command that opens the HelpBox window modally and reports success once the user
' closes it, reading nothing from the command data and changing no document.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class About
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim helpForm As New HelpBox
        helpForm.ShowDialog()
        Return Result.Succeeded
    End Function


End Class
