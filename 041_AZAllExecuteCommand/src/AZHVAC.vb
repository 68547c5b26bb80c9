' Revit external command that opens the HVAC form modelessly and gives it an external event backed
' by the ExecuteEventLoadFamily handler, the same handler type the duct accessory command uses.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AZHVAC
    Implements IExternalCommand
    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Autodesk.Revit.DB.Document
    Private _exEvent As ExternalEvent
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim uiApp As UIApplication = commandData.Application
        application = uiApp.Application
        Dim uiDoc As UIDocument = uiApp.ActiveUIDocument
        document = uiDoc.Document
        ' When the shared initialization returns False, the command exits with Succeeded, so no
        ' error dialog appears and no form opens.
        If CommInit.InitIncludeFuncAndProperty(commandData, New AZCommTools.Init) = False Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim myEventLevel As New AZCommTools.ExecuteEventLoadFamily
        _exEvent = ExternalEvent.Create(myEventLevel)

        Dim m1 As New AZCommTools.HVACFrm
        m1.eventHandler = _exEvent
        ' The form is shown with a WindowsHandler as its owner window only when IsFromOpen returns
        ' False. Execute returns immediately either way, leaving the form running modeless.
        If Not CommonClass.IsFromOpen(m1) Then
            m1.Show(New PeltaTia.WindowsHandler())
        End If
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
