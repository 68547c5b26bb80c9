' Revit external command that stores the running application, the command data and the active
' document in shared members, then opens the PropertyShow window modeless, owned by a
' PeltaTia.WindowsHandler.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


''' <summary>
''' Manual transaction mode means Revit opens no transaction for this command, so any model change
''' must start its own Transaction.
''' </summary>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AZPropertyShow
    Implements IExternalCommand

    ''' <summary>
    ''' Opens PropertyShow modeless without initialising the environment or checking the
    ''' selection. Only m_app, m_commandData and m_doc are set beforehand. This command always
    ''' returns Succeeded.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application

        Dim rvtUiDoc As UIDocument = commandData.Application.ActiveUIDocument
        ' With no document open, ActiveUIDocument is Nothing and this line throws.
        Dim rvtDoc As Document = commandData.Application.ActiveUIDocument.Document
        ' Each run overwrites these shared members before the form is created.
        m_app = commandData.Application.Application
        m_commandData = commandData
        m_doc = commandData.Application.ActiveUIDocument.Document


        Dim propertyForm As New PropertyShow()
        ' Show returns at once, so Execute reports Succeeded while the window stays open.
        propertyForm.Show(New PeltaTia.WindowsHandler())
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
