' Revit external command that opens the WYSBFrm form modelessly and then keeps Execute running,
' repeatedly calling OperationElement on the form until its IsStop flag turns True.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports PeltaTia.CommonClass
Imports AZCommTools
Imports AZCommInit


<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class AZWYClass
    Implements IExternalCommand
    Private _exEvent As ExternalEvent
    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Autodesk.Revit.DB.Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim uiApp As UIApplication = commandData.Application
        application = uiApp.Application
        Dim uiDoc As UIDocument = uiApp.ActiveUIDocument
        document = uiDoc.Document
        If CommInit.InitIncludeFuncAndProperty(commandData, New AZCommTools.Init) = False Then
            Return Result.Succeeded
        End If
        Dim m11 As New AZCommTools.WYSBFrm(uiApp)
        ' When IsFromOpen reports True, the freshly built form is disposed rather than shown, so a
        ' second instance is not left alive.
        If IsFromOpen(m11) Then
            m11.Dispose()
            Return Result.Succeeded
        End If
        m11.Show(New PeltaTia.WindowsHandler())
        ' Execute does not return while this loop runs. Each pass checks IsStop first, so
        ' OperationElement is not called again once the form has set it.
        While (True)
            If m11.IsStop = True Then
                Exit While
            End If
            m11.OperationElement()
        End While
        Return Result.Succeeded
    End Function

End Class
