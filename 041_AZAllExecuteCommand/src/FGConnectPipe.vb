' Revit external command that opens the FGConnectFrm pipe connection form modelessly, built with
' the UIApplication. No external event is attached, so any Revit API work the form does is not
' routed through an event set up here.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommTools
Imports AZCommInit

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class FGConnectPipe
    Implements IExternalCommand
    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uiApp As UIApplication = commandData.Application
        application = uiApp.Application
        Dim uiDoc As UIDocument = uiApp.ActiveUIDocument
        document = uiDoc.Document
        If CommInit.InitIncludeFuncAndProperty(commandData, New AZCommTools.Init) = False Then
            Return Result.Succeeded
        End If
        Dim FGFrm As New FGConnectFrm(uiApp)
        ' The form is created before the check so IsFromOpen can inspect it; if the check returns
        ' True, this instance is neither shown nor disposed here.
        If Not FunCommClass.IsFromOpen(FGFrm) Then
            FGFrm.Show(New PeltaTia.WindowsHandler)
        End If
        Return Result.Succeeded
    End Function

End Class
