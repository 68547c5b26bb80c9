' Revit external command that stores the active document in the shared m_doc field, runs the
' shared initialization, and then shows the all-elements calculation form as a modal dialog.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB


<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class AZProjectCalcClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        m_doc = commandData.Application.ActiveUIDocument.Document

        ' A failed initialization still returns Succeeded, so Revit reports no error and the form
        ' is never shown.
        If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, "", m_SysPath, g_db, g_SysDb) Then
            Return Result.Succeeded
        End If

        Dim AZCal As New AZAllElemCalcFrm
        AZCal.ShowDialog()


        Return Result.Succeeded
    End Function
End Class
