' Revit external command that opens the modeless stand-pipe drawing form, keeping only one such
' form open. When the active view is not a floor plan, a modal FloorForm runs first, and the
' command stops unless that form's IsOpenBtn flag comes back True.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommTools
Imports AZCommInit

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AZDrawStandPipe
    Implements IExternalCommand
    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document
    Private _exEvent As ExternalEvent
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim uiApp As UIApplication = commandData.Application
        application = uiApp.Application
        Dim uiDoc As UIDocument = uiApp.ActiveUIDocument
        document = uiDoc.Document
        ' Initialization is checked only after the document fields are filled, and a False result
        ' still ends with Succeeded.
        If CommInit.InitIncludeFuncAndProperty(commandData, New AZCommTools.Init) = False Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim createMode As ViewPlan = TryCast(uiDoc.ActiveView, ViewPlan)
        If createMode Is Nothing Then
            Dim m1 As New FloorForm(uiApp)
            m1.ShowDialog()
            If m1.IsOpenBtn = False Then Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim m11 As New DrawForm(uiApp)
        Dim forms As System.Windows.Forms.FormCollection = System.Windows.Forms.Application.OpenForms
        Dim form As System.Windows.Forms.Form = forms(m11.Name)
        ' A fresh DrawForm is built before the lookup so its Name can be read. If a DrawForm with
        ' that name is already open, the new instance is closed and the existing one is brought
        ' forward instead.
        If (form IsNot Nothing) AndAlso (TypeOf form Is DrawForm) Then
            m11.Close()
            form.Activate()
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        ' The form is shown modeless, owned by the host's main window, then activated so it takes
        ' focus.
        m11.Show(New PeltaTia.WindowsHandler())
        m11.Activate()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
