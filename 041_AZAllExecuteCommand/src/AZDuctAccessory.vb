' Revit external command that opens the duct accessory form modelessly and wires it to an external
' event backed by ExecuteEventLoadFamily, so the form can still request Revit API work after
' Execute has returned.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AZDuctAccessory
    Implements IExternalCommand
    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document
    Private _exEvent As ExternalEvent
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim uiApp As UIApplication = commandData.Application
        application = uiApp.Application
        Dim uiDoc As UIDocument = uiApp.ActiveUIDocument
        document = uiDoc.Document
        If CommInit.InitIncludeFuncAndProperty(commandData, New AZCommTools.Init) = False Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim myEventLevel As New AZCommTools.ExecuteEventLoadFamily
        ' The event is created here inside Execute because ExternalEvent.Create is only allowed in
        ' a valid Revit API context, which the modeless form will not have later.
        _exEvent = ExternalEvent.Create(myEventLevel)

        Dim m1 As New AZCommTools.DuctAccessoryFrm
        ' The event is attached before the IsFromOpen check, so it is set even on an instance that
        ' ends up not shown.
        m1.eventHandler = _exEvent
        If Not CommonClass.IsFromOpen(m1) Then
            m1.Show(New PeltaTia.WindowsHandler())
        End If

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
