' Revit command that opens the report content form after project initialisation. It passes the
' form the project document manager and base property that initialisation prepared. The form is
' shown modelessly only when IsFromOpen reports False, and a False from initialisation ends the
' command with Succeeded.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia
''' <summary>
''' 报告内容设置
''' </summary>
''' <remarks></remarks>
'报告内容设置
<Transaction(TransactionMode.Manual),
 Journaling(JournalingMode.UsingCommandData),
 Regeneration(RegenerationOption.Manual)>
Public Class ReportClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document
        If Not CommInit.InitIncludeFuncAndProperty(commandData, New ElteNex.Init()) Then
            Return Result.Succeeded
        End If
        Dim frmOpne As New ElteNex.ReportFrm

        ' These values are read from CommInit only after initialisation has passed, so the form
        ' gets the prepared values.
        frmOpne.ProjectDocumentManager = CommInit.ProjectDocment3DManager
        frmOpne.BaseProperty = CommInit.BaseProperty

        If CommonClass.IsFromOpen(frmOpne) = False Then
            Call frmOpne.Show(New WindowsHandler())
        End If

        Return Result.Succeeded
    End Function

End Class
