' Revit external command that, after a shared initialization check, opens the alignment form
' modelessly and hands it an external event, so the form can later have Revit run the
' ExecuteEventLevelAlig handler.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class AZAlignment
    Implements IExternalCommand
    Private _exEvent As ExternalEvent
    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' A False result ends the command quietly with Succeeded rather than Failed or Cancelled,
        ' so Revit shows no error.
        If CommInit.InitIncludeFuncAndProperty(commandData, New AZCommTools.Init) = False Then
            Return Result.Succeeded
        End If
        Dim uiApp As UIApplication = commandData.Application
        application = uiApp.Application
        Dim uiDoc As UIDocument = uiApp.ActiveUIDocument
        document = uiDoc.Document

        Dim myEventLevel As New AZCommTools.ExecuteEventLevelAlig
        _exEvent = ExternalEvent.Create(myEventLevel)

        Dim m1 As New AZCommTools.AligFrm
        ' Init runs and the event is attached only when IsFromOpen returns False; otherwise this
        ' new form instance is simply not shown.
        If Not FunCommClass.IsFromOpen(m1) Then
            m1.AligFrmInit(uiApp)
            m1.eventHandler = _exEvent
            m1.Show(New PeltaTia.WindowsHandler())
        End If

        Return Result.Succeeded
    End Function

End Class
