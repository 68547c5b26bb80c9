' Revit command that, after shared setup succeeds, creates an ExecuteEventSetSystemLoop, calls its
' Execute with the UIApplication, and opens SpecialtySystemSetFrm with that object and the active
' UIDocument. The form also receives the electrical, plumbing and HVAC system managers from
' CommInit.ProjectDocment3DManager before it is shown. No DocumentChanged handler is registered
' here.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SpecialtySystemSet
    Implements IExternalCommand

    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document
    Private eveSetElec As ExecuteEventSetSystemLoop

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uidoc = commandData.Application
        application = uidoc.Application
        Dim activeDoc As UIDocument = uidoc.ActiveUIDocument
        document = activeDoc.Document
        m_app = commandData.Application.Application
        m_doc = commandData.Application.ActiveUIDocument.Document


        If CommInit.InitIncludeFuncAndProperty(commandData, , m_SysPath, g_db) = False Then
            Return Result.Succeeded
        End If

        eveSetElec = New ExecuteEventSetSystemLoop
        ' Execute is called on the event object before the form receives it, so the form starts
        ' with an object that has already been given the UIApplication.
        eveSetElec.Execute(uidoc)

        Dim frmEditNavSystem As New SpecialtySystemSetFrm(eveSetElec, commandData.Application.ActiveUIDocument)

        frmEditNavSystem.ElecSystemManager = CommInit.ProjectDocment3DManager.ElecSystemManager
        frmEditNavSystem.PlumbingSystemManager = CommInit.ProjectDocment3DManager.PlumSystemManager
        frmEditNavSystem.HvacSystemManager = CommInit.ProjectDocment3DManager.HvacSystemManager

        ' The form is shown with a WindowsHandler as its owner argument instead of being made
        ' TopMost; Execute returns while the form stays open.
        frmEditNavSystem.Show(New WindowsHandler)
        Return Result.Succeeded
    End Function

End Class
