' Starts the element replacement tool from Revit. It first sets up the shared helper data for the
' command and refuses any active view that is not a plan view. It then shows one modeless
' ElementReplaceForm owned by the Revit window. If a form of that type is already open, that form
' is brought forward instead of opening a second one.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class BeamReplaceExecute : Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        RevitDevHelper.ExterEventHandler.Register()
        App.RvtData.InitData(commandData)
        FuncIxreVik.RevitDwgClass.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        ' A non-plan view ends the command with Succeeded after the notice, so Revit reports no
        ' error and nothing further runs.
        If TypeOf doc.ActiveView Is ViewPlan = False Then
            Autodesk.Revit.UI.TaskDialog.Show("提示", "该功能仅支持平面视图下操作，请先切换到平面视图")
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        ' The document is saved on every run in a plan view when it already has a file path,
        ' before the form opens, even when an existing form is only reactivated.
        If Not String.IsNullOrEmpty(doc.PathName) Then
            doc.Save()
        End If
        ' This instance is built before the lookup because its Name is the key used to find an
        ' already open form of the same kind.
        Dim dialogy = New ElementReplaceForm()
        Dim forms = Application.OpenForms
        Dim checkform = forms(dialogy.Name)
        If (checkform IsNot Nothing AndAlso TypeOf checkform Is ElementReplaceForm) Then
            ' The new instance is never shown in this branch, so it is closed and the existing
            ' form keeps its state.
            dialogy.Close()
            checkform.Activate()
        Else
            dialogy.Show(New PeltaTia.WindowsHandler())
        End If
        Return Result.Succeeded
    End Function
End Class
