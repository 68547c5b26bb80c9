' Revit command that runs project initialisation and then opens the property name settings form
' for the initialised project document manager. The form is modal, so Execute waits until the user
' closes it. Failed initialisation ends the command quietly with Succeeded.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia

''' <summary>
''' 工程量参数命令
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual),
 Journaling(JournalingMode.UsingCommandData),
 Regeneration(RegenerationOption.Manual)>
Public Class PropertyNameSetting
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        m_doc = commandData.Application.ActiveUIDocument.Document

        If Not CommInit.InitIncludeFuncAndProperty(commandData, New ElteNex.Init()) Then
            Return Result.Succeeded
        End If

        ' CommInit.ProjectDocment3DManager is read only after initialisation has passed, so the
        ' form gets the manager that initialisation prepared.
        Dim frmOpne As New ElteNex.PropertyNameSettingFrom(CommInit.ProjectDocment3DManager)
        ' ShowDialog blocks here, unlike the modeless Show used by the other setting commands, so
        ' no open-form check is needed.
        frmOpne.ShowDialog()
        Return Result.Succeeded
    End Function

End Class
