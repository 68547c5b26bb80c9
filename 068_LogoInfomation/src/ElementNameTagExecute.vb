' Revit external command that shows one modeless ElementNameTagForm for the active document, or
' brings an already open one to the front instead of opening a second.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports RevitDevHelper

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ElementNameTagExecute
    Implements IExternalCommand

    Private doc As Document
    Private uiDoc As UIDocument
    Private uiapp As UIApplication

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        ExterEventHandler.Register()
        RevitData.Revit.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document
        uiapp = commandData.Application
        uiDoc = commandData.Application.ActiveUIDocument

        ElementNameTag()
        ' Show returns at once, so the command reports success while the form stays open.
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    Private Sub ElementNameTag()
        Dim form = New ElementNameTagForm(doc)
        Dim forms = System.Windows.Forms.Application.OpenForms
        ' Looks up an open form by the new instance's Name; Item returns Nothing when no open form
        ' matches.
        Dim f = forms.Item(form.Name)
        If Not f Is Nothing AndAlso TypeOf f Is ElementNameTagForm Then
            ' The fresh instance is closed so that only one tagging window exists.
            form.Close()
            f.Activate()
        Else
            Dim ipUIMainWindow = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            form.Show(System.Windows.Forms.Control.FromHandle(ipUIMainWindow))
        End If
    End Sub
End Class
