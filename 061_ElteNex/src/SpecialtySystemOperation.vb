' Revit command that, after shared setup succeeds, opens SpecialtySystemOperationFrm modelessly
' for the active UIDocument and returns Succeeded. Unlike the other system commands, it creates no
' event object, hands no system managers to the form and registers no DocumentChanged handler.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit



<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SpecialtySystemOperation
    Implements IExternalCommand

    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uidoc = commandData.Application
        application = uidoc.Application
        Dim activeDoc = uidoc.ActiveUIDocument
        document = activeDoc.Document

        m_app = commandData.Application.Application
        m_doc = commandData.Application.ActiveUIDocument.Document

        ' Setup is called without g_SysDb; a False result ends the command as Succeeded with no
        ' form shown.
        If CommInit.InitIncludeFuncAndProperty(commandData, , m_SysPath, g_db) = False Then
            Return Result.Succeeded
        End If


        Dim selFrm As New SpecialtySystemOperationFrm(activeDoc)

        selFrm.Show()
        Return Result.Succeeded
    End Function


End Class
