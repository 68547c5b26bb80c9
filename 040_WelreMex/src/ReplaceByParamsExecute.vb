' Sets up the shared helper data and shows one modeless ElementReplaceByParamsForm owned by the
' Revit window. A form of that type that is already open is reactivated instead. Unlike the beam
' replace command, there is no plan-view check and no save.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class ReplaceByParamsExecute : Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        RevitDevHelper.ExterEventHandler.Register()
        App.RvtData.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument

        ' This instance exists first so its Name can be used to look up an already open form of
        ' the same kind.
        Dim dialogy = New ElementReplaceByParamsForm()
        Dim forms = Application.OpenForms
        Dim checkform = forms(dialogy.Name)
        If (checkform IsNot Nothing AndAlso TypeOf checkform Is ElementReplaceByParamsForm) Then
            ' The unshown new instance is closed, so the reactivated form remains the only one.
            dialogy.Close()
            checkform.Activate()
        Else
            dialogy.Show(New PeltaTia.WindowsHandler())
        End If


        Return Result.Succeeded
    End Function
End Class
