' Revit command that opens DrawFloorsStteingFrm modally with the active document. ShowDialog
' blocks the command until the form closes, and Succeeded is returned whatever the dialog result.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports RevitLibIxreVik

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class DrawFloorsStteingClass
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim frm As New DrawFloorsStteingFrm
        frm.doc = commandData.Application.ActiveUIDocument.Document
        frm.ShowDialog()


        Return Result.Succeeded
    End Function

End Class
