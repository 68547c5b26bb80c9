' Revit external command that, once the shared initialization succeeds, creates a
' RingAndCasingClass and calls its Init. The command passes it no command data, application or
' document.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AZRingAndCasing
    Implements IExternalCommand
    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document
    Private _exEvent As ExternalEvent
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' As in AZAlignment, initialization is checked before anything is read from commandData,
        ' and a False result returns Succeeded.
        If CommInit.InitIncludeFuncAndProperty(commandData, New AZCommTools.Init) = False Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim m1 As New AZCommTools.RingAndCasingClass
        m1.Init()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
