' Revit external command that registers the external event handler and then opens the
' CreateStairsFrm form modelessly. The form gets the document and UIDocument. It is owned by the
' Revit application window, and the command returns Succeeded without waiting for the form to
' close.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Windows
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class DrawStairsClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Registered before the form exists, so the form can raise events back into Revit's API
        ' context.
        ExterEventHandler.Register()
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        ' ComponentManager.ApplicationWindow gives Revit's application window handle to use as the
        ' owner.
        Dim WinHandle As IntPtr = ComponentManager.ApplicationWindow
        Dim frm As New CreateStairsFrm
        frm.doc = doc
        frm.uiDoc = uiDoc
        If PlanDrawPublicClass.IsFromOpen(frm) Then
        Else
            frm.Show(Control.FromHandle(WinHandle))
        End If

        Return Result.Succeeded
    End Function

End Class
