' Revit external command that runs the shared initialization and then shows the all-elements
' calculation form modally, like the project calculation command but without storing the active
' document first.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB


<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class AZTestAllCalcClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, "", m_SysPath, g_db, g_SysDb) Then
            Return Result.Succeeded
        End If

        Dim AZCal As New AZAllElemCalcFrm
        AZCal.ShowDialog()
        Return Result.Succeeded
    End Function
End Class
