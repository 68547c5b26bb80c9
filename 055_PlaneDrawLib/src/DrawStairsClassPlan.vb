' Revit external command that registers the external event handler and opens CreateStairPlanfrm as
' a modeless window owned by Revit. It hands the form the document and UIDocument. It then returns
' Succeeded at once, so the form does its work afterwards through the registered handler.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Windows
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class DrawStairsClassPlan
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ExterEventHandler.Register()
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim WinHandle As IntPtr = ComponentManager.ApplicationWindow
        Dim frm As New CreateStairPlanfrm
        frm.doc = doc
        frm.uiDoc = uiDoc
        ' A new window is shown only if IsFromOpen reports False for this form instance.
        If PlanDrawPublicClass.IsFromOpen(frm) Then
        Else
            frm.Show(Control.FromHandle(WinHandle))
        End If

        Return Result.Succeeded
    End Function

End Class
